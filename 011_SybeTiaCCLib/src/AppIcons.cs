/*
 * Gives the library one place to get icon images as raw byte arrays, grouped into status icons,
 * logo sizes and edit-action icons. Each property forwards its read to the matching member of
 * Icons, so this class keeps no state of its own.
 */
namespace SybeTia.CCLib
{
    /// <summary>
    /// Expression-bodied properties are evaluated on every read and never cached, so callers get
    /// whatever Icons returns at that moment.
    /// </summary>
    public static class AppIcons
    {
        public static byte[] Log => Icons.icon_log;
        public static byte[] Info => Icons.icon_info;
        public static byte[] Restart => Icons.icon_restart;
        public static byte[] OpenApp => Icons.icon_openapp;
        public static byte[] Status => Icons.icon_status;
        public static byte[] Passavante => Icons.icon_passavante;
        public static byte[] PendingMessages => Icons.icon_pending_messages;
        public static byte[] ArautoSync => Icons.icon_arauto_sync;
        public static byte[] Instances => Icons.icon_instances;

        public static byte[] MCLogo_20x => Icons.mclogo_20x;
        public static byte[] MCLogo_32x => Icons.mclogo_32x;
        public static byte[] MCLogo_64x => Icons.mclogo_64x;
        public static byte[] MCLogo_96x => Icons.mclogo_96x;
        public static byte[] MCLogo_128x => Icons.mclogo_128x;
        /// <summary>
        /// The _Ico properties read the mclogo_min members of Icons, not members named like the
        /// property.
        /// </summary>
        public static byte[] MCLogo_16x_Ico => Icons.mclogo_min_16;
        public static byte[] MCLogo_32x_Ico => Icons.mclogo_min_32;
        public static byte[] MCLogo_64x_Ico => Icons.mclogo_min_64;

        public static byte[] Add => Icons.icon_add;
        public static byte[] Edit => Icons.icon_edit;
        public static byte[] Remove => Icons.icon_remove;
        public static byte[] Check => Icons.icon_check;
    }
}
