namespace SybeTia.UpdateFollowUp;

/// <summary>
/// The Windows Forms start-up settings that newer SDKs generate; net48 has no generator for them.
/// </summary>
internal static class ApplicationConfiguration
{
    public static void Initialize()
    {
        Application.EnableVisualStyles();
        Application.SetCompatibleTextRenderingDefault(false);
    }
}
