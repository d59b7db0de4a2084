/*
 * Renders a notification as a rounded Border filled with the colour converted from CategoryColor.
 * The Border gets a tag with ActionType None and no Data, and it is returned without any child
 * content.
 */
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.UserInterface.Events;
using SolidWorks.Interop.swconst;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Threading;
using System.Windows.Media.Animation;
using Image = System.Windows.Controls.Image;
using Button = System.Windows.Controls.Button;
using Control = System.Windows.Controls.Control;
using Point = System.Windows.Point;

namespace SybeTia.UserInterface.Models
{
    internal class Notification: SybeTia.CLib.Models.Notification
    {
        public Border GetView()
        {
            // Unlike the other model views, this tag's Data is left unset, so a handler cannot get
            // back to the notification through it.
            MCUIControlTag tag = new MCUIControlTag()
            {
                ActionType = EventActionType_e.None
            };

            // The border stretches to the width its parent gives it. With no Child and no fixed
            // size, its height comes only from the parent's layout.
            Border border = new Border
            {
                Background = new SolidColorBrush(ColorsHelper.ConvertColor(CategoryColor)),
                Margin = new Thickness(5),
                CornerRadius = new CornerRadius(5),
                Width = double.NaN,
                Height = double.NaN,
                VerticalAlignment = VerticalAlignment.Stretch,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Tag = tag
            };

            return border;
        }

    }
}
