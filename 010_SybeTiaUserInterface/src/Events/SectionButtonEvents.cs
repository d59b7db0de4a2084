/*
 * Gives section buttons a bottom-bar hover and selection look by editing the Border named BORDER
 * inside each button's template. UpdateMCDesignStyle wires the mouse handlers and applies the
 * resting state. Select and Unselect mark a button by filling or clearing that border's
 * background, and IsSelected reads the background back, so a mouse leave removes the bar only from
 * buttons that are not selected. SetBorder is the shared helper that sets each side to 3 or 0.
 */
using SybeTia.CCLib;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SybeTia.UserInterface.Events
{
    public static class SectionButtonEvents
    {

        /// <summary>
        /// Handlers are added on every call, so calling this twice on one button runs each handler
        /// twice. The closing OnMouseLeave call applies the unselected look at once.
        /// </summary>
        public static void UpdateMCDesignStyle(Button btn)
        {
            // Attach mouse event handlers
            btn.MouseEnter += OnMouseEnter;
            btn.MouseLeave += OnMouseLeave;

            // Address the button background to display only the Border
            btn.Background = null;
            btn.BorderThickness = new Thickness(3);

            // Trigger the initial state
            OnMouseLeave(btn, EventArgs.Empty);
        }
        public static void Select(Button btn)
        {
            // FindName returns null until the template has been applied, and then Select does
            // nothing. The background set here is what IsSelected tests later.
            if (btn.Template.FindName("BORDER", btn) is Border border)
            {
                SetBorder(border, false, false, false, true);
               
                // A solid white BorderBrush gets the theme gradient, and any other brush gets the
                // light-to-white gradient. Start point (0.5,1) places the first colour at the
                // bottom.
                if (btn.BorderBrush is SolidColorBrush brushBorderBrush && brushBorderBrush.Color == Colors.White)
                {
                    border.Background = new LinearGradientBrush(CLib.Const.MCMainThemeColors.MainColorThemeLight, CLib.Const.MCMainThemeColors.MainColorTheme, new Point(0.5, 1), new Point(0.5, 0));
                }
                else
                {
                    border.Background = new LinearGradientBrush(CLib.Const.MCMainThemeColors.MainColorThemeLightLight, Colors.White, new Point(0.5, 1), new Point(0.5, 0));
                }
            }
        }

        public static void OnExtendedButton_IsMouseOver(object sender, EventArgs e)
        {

        }
     
        public static void OnExtendedButtonMouseEnter(object sender, EventArgs e)
        {
            UIStaticFunctions.MainInstance.EXTENDED_TAB_ITEMS.Visibility = Visibility.Visible;
        }
        public static void OnExtendedButtonMouseLeave(object sender, EventArgs e)
        {
            UIStaticFunctions.MainInstance.EXTENDED_TAB_ITEMS.Visibility = Visibility.Collapsed;
        }
        public static void Unselect(Button btn)
        {
            if (btn.Template.FindName("BORDER", btn) is Border border)
            {
                SetBorder(border, false, false, false, false);                
                border.Background = null;
            }
        }
        public static bool IsSelected(Button btn)
        {
            if (btn.Template.FindName("BORDER", btn) is Border border)
            {
                // Selection is stored only as a background that is neither null nor Transparent.
                return !(border.Background == Brushes.Transparent || border.Background == null);
            }
            return false;
        }

        public static void OnMouseEnter(object sender, EventArgs e)
        {
            if (sender is Button btn)
            {
                // The null-conditional skips the whole update when there is no application
                // instance. Invoke runs the change synchronously on the UI thread.
                MCContext.APPINSTANCE?.USERINTERFACE.Dispatcher.Invoke(() =>
                {

                    if (btn.Template.FindName("BORDER", btn) is Border border)
                    {
                        SetBorder(border, false, false, false, true);
                    }
                });                
            }
        }

        public static void OnMouseLeave(object sender, EventArgs e)
        {
            if (sender is Button btn)
            {
                MCContext.APPINSTANCE?.USERINTERFACE.Dispatcher.Invoke(() =>
                {

                    if (btn.Template.FindName("BORDER", btn) is Border border)
                    {
                        // Selected buttons keep their bottom bar when the pointer leaves.
                        if(!IsSelected(btn))
                            SetBorder(border, false, false, false, false);
                       
                    }
                });                             
            }
        }

        public static void SetBorder(Border border, bool left = false, bool top = false, bool right = false, bool bottom = false)
        {
            // Example: SetBorder(b, bottom: true) gives Thickness(0,0,0,3).
            border.BorderThickness = new Thickness(
               left ? 3 : 0,
               top ? 3 : 0,
               right ? 3 : 0,
               bottom ? 3 : 0);

        }

      

    }

   
}
