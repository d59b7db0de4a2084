/*
 * Builds runtime options from the command-line arguments, then runs the follow-up window until it
 * closes.
 */
namespace SybeTia.UpdateFollowUp
{
    internal static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            var runtimeOptions = UpdateFollowUpRuntimeOptions.FromArgs(args);
            ApplicationConfiguration.Initialize();
            Application.Run(new UpdateFollowUpUI(runtimeOptions));
        }
    }
}
