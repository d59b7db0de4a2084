/*
 * String names for local service events. Each name is the Prefix value, a colon and an action in
 * camel case, for example local:service plus :restartService.
 */
namespace SybeTia.CCLib
{
    public static class LocalEventNames
    {
        public static class Service
        {
            /// <summary>
            /// The other constants are full literals and don't reference Prefix, so changing Prefix
            /// leaves them unchanged; new names should keep the same shape.
            /// </summary>
            public const string Prefix = "local:service";
            public const string UpdateTrayIcon = "local:service:updateTrayIcon";
            public const string UpdateRunningInstances = "local:service:updateRunningInstances";
            public const string OpenNewIssue = "local:service:openNewIssue";
            public const string OpenStandaloneApp = "local:service:openStandaloneApp";
            public const string OpenSettings = "local:service:openSettings";
            public const string RestartService = "local:service:restartService";
        }
    }
}
