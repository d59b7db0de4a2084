/*
 * Brightens or darkens a System.Drawing color and converts colors between System.Drawing and WPF,
 * copying all four channels.
 */
namespace SybeTia.CLib.Helpers
{
    public static class ColorsHelper
    {
        public static System.Drawing.Color AdjustBrightness(System.Drawing.Color originalColour, double brightnessFactor)
        {

            // Alpha is kept; each channel is multiplied, clamped to 0–255, then truncated by the
            // cast: R=200 at 1.5 gives 255, and R=101 at 0.5 gives 50.
            return System.Drawing.Color.FromArgb(
                originalColour.A,
                (byte)Math.Clamp(originalColour.R * brightnessFactor, 0, 255),
                (byte)Math.Clamp(originalColour.G * brightnessFactor, 0, 255),
                (byte)Math.Clamp(originalColour.B * brightnessFactor, 0, 255)
            );
        }

        public static System.Windows.Media.Color ConvertColor(System.Drawing.Color color)
        {
            return System.Windows.Media.Color.FromArgb(color.A, color.R, color.G, color.B);
        }

        public static System.Drawing.Color ConvertColor(System.Windows.Media.Color color)
        {
            return System.Drawing.Color.FromArgb(color.A, color.R, color.G, color.B);
        }


    }
}
