/*
 * Hover effects for web-post buttons, drawn on the element named "BORDER" in each button's
 * template. Entering draws a 2-unit underline. Leaving removes it only when that border's
 * background is transparent or null, so a border that has a background keeps its underline.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.TextFormatting;
using System.Windows.Threading;

namespace SybeTia.UserInterface.Events
{
    public static class WebPostsEvents
    {
        public static void MCOnMouseEnter(object sender, EventArgs e)
        {
            // CurrentDispatcher is the calling thread's dispatcher, so Invoke runs the body at
            // once on that same thread.
            Dispatcher.CurrentDispatcher.Invoke(() =>
            {

                Button button = (Button)sender;
                // If the template has no element named "BORDER", FindName returns null and
                // SetBorder then throws NullReferenceException.
                Border border = (Border)button.Template.FindName("BORDER", button);
                SetBorder(border, bottom: true);
            });
        }
        public static void MCOnMouseLeave(object sender, EventArgs e)
        {
            Dispatcher.CurrentDispatcher.Invoke(() =>
            {
                Button button = (Button)sender;
                Border border = (Border)button.Template.FindName("BORDER", button);
                if (border.Background == System.Windows.Media.Brushes.Transparent || border.Background == null)
                {
                    SetBorder(border);
                }
            });
        }

        public static void SetBorder(Border border, bool left = false, bool top = false, bool right = false, bool bottom = false)
        {
            // Each true flag gives a side 2 units and each false flag gives 0. For example, bottom
            // alone gives left 0, top 0, right 0 and bottom 2.
            border.BorderThickness = new Thickness() { Bottom = bottom ? 2 : 0, Left= left ? 2 : 0,Top= top ? 2 : 0, Right= right ? 2 : 0 };
        }
        

    }
}
