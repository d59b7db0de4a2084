/*
 * Builds a clickable WPF card for one blog post. A style-less Button wraps a three-row Grid
 * holding the post image, the Tag text and a shortened title. The Grid and the Button each carry
 * an MCUIControlTag whose Data is this instance, so the click and mouse-enter/leave handlers wired
 * at the end get back to the post from the sender's tag. The image is loaded from ImageUrl and
 * decoded at the card width.
 */
using Microsoft.Web.WebView2.Wpf;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.UserInterface.Events;
using Newtonsoft.Json;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using Point = System.Windows.Point;

namespace SybeTia.UserInterface.Models
{
    public class Blog: SybeTia.CLib.Models.Blog
    {
        public UIElement GetView()
        {
            Grid grid = new Grid()
            {
                Width = UIDesignOptions.GRID_CONTENT_ITEM_WIDTH,
                Height = double.NaN,
                Margin = new Thickness(5),
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.None,
                    Data = this
                }
            };

            // Row 0 is the star row for the image; rows 1 and 2 size to their text, so the image
            // row takes whatever height is left after the two text lines.
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Star) });
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });

            // Uri(string) throws on a null or relative ImageUrl, so this needs an absolute
            // address. Setting only DecodePixelWidth keeps the aspect ratio when the bitmap is
            // decoded.
            Image image = new Image
            {
                Width = double.NaN,
                Source = new BitmapImage(new Uri(this.ImageUrl))
                {
                    DecodePixelWidth = UIDesignOptions.GRID_CONTENT_ITEM_WIDTH
                }
            };
            Grid.SetRow(image, 0);

            TextBlock typeText = new TextBlock()
            {
                VerticalAlignment = VerticalAlignment.Center,
                Text = Tag
            };
            Grid.SetRow(typeText, 1);

            // BeautifyTextTitle is given the maximum title length, which keeps long titles to a
            // size that fits the fixed card width.
            TextBlock titleText = new TextBlock()
            {
                FontWeight = FontWeights.SemiBold,
                VerticalAlignment = VerticalAlignment.Stretch,
                Text = TextUtil.BeautifyTextTitle(Title, UIDesignOptions.GRID_CONTENT_ITEM_TITLE_MAXLENGTH)
            };

            Grid.SetRow(titleText, 2);

            grid.Children.Add(image);
            grid.Children.Add(typeText);
            grid.Children.Add(titleText);

            // Wrapping the grid as the Button's Content makes the whole card one click target. The
            // Button gets its own tag because the handlers receive the Button, not the inner Grid,
            // as sender.
            Button uc = new Button()
            {
                Style = UIDesignOptions.ButtonsNoStyleNoBorder,
                BorderBrush = UIDesignOptions.MainThemeColor,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Content = grid,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.None,
                    Data = this
                }
            };

            // All three handlers are shared static methods, and each one reads the post from the
            // sender's tag.
            uc.Click += GeneralEvents.OpenProcessUrlOrPathEvent;
            uc.MouseEnter += WebPostsEvents.MCOnMouseEnter;
            uc.MouseLeave += WebPostsEvents.MCOnMouseLeave;
            return uc;
        }
    }
}
