/*
 * Settings for PassavanteServer: required pipe name, access scope defaulting to current user, and
 * whether authenticated users may connect machine-wide.
 */
namespace SybeTia.Arauto.Client.Passavante
{
    public sealed class PassavanteServerOptions
    {
        public string PipeName { get; set; } = string.Empty;
        public PassavantePipeScope Scope { get; set; } = PassavantePipeScope.CurrentUser;
        public bool AllowAuthenticatedUsers { get; set; } = true;
    }

    public enum PassavantePipeScope
    {
        CurrentUser,
        LocalMachine
    }
}
