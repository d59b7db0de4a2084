/*
 * Adds a WPF card to the library Training model: GetView stacks the image, the tag text and the
 * shortened title in a fixed-width grid and wraps it in an unstyled button whose tag carries this
 * object to the shared click handler.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Models;
using SybeTia.UserInterface.Events;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

namespace SybeTia.UserInterface.Models
{
    public class Training : SybeTia.CLib.Models.Training
    {

        public UIElement GetView()
        {
            // The width is fixed to the item width, while NaN height lets the card grow to fit its
            // rows.
            Grid view = new()
            {
                Width = UIDesignOptions.GRID_CONTENT_ITEM_WIDTH,
                Height = Double.NaN,
                Margin = new Thickness(5)
            };

            // Main grid rows.
            view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });
            // The image row takes the remaining space; the two text rows size to their content.
            view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });

            // Image grid: first row.
            Image image = new()
            {
                Width = Double.NaN,
                Source = new BitmapImage(new Uri(this.ImageUrl))
                {
                    DecodePixelWidth = UIDesignOptions.GRID_CONTENT_ITEM_WIDTH
                }
            };
            // The Uri constructor above throws when ImageUrl is null or not a valid URI, so this
            // view needs a usable ImageUrl. Decoding at the item width keeps the bitmap at display
            // size.
            Grid.SetRow(image, 0);
            TextBlock nameLabel = new()
            {
                VerticalAlignment = VerticalAlignment.Center,
                Text = this.Tag
            };
            Grid.SetRow(nameLabel, 1);
            TextBlock fullNameLabel = new()
            {
                FontWeight = FontWeights.SemiBold,
                VerticalAlignment = VerticalAlignment.Stretch,
                Text = CCLib.Helpers.TextUtil.BeautifyTextTitle(this.Title, UIDesignOptions.GRID_CONTENT_ITEM_TITLE_MAXLENGTH)
            };
            Grid.SetRow(fullNameLabel, 2);
            view.Children.Add(image);
            view.Children.Add(nameLabel);
            view.Children.Add(fullNameLabel);

            // OpenProcessUrlOrPathEvent acts only when Data is a string or a WebPost, or when the
            // action is the remote-access one, so a click's effect depends on that type check.
            Button button = new()
            {
                Style = UIDesignOptions.ButtonsNoStyleNoBorder,
                BorderBrush = UIDesignOptions.MainThemeColor,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Content = view,
                Tag = new MCUIControlTag
                {
                    ActionType = CCLib.Const.EventActionType_e.DefaultAction,
                    Data = this
                }
            };
            button.Click += GeneralEvents.OpenProcessUrlOrPathEvent;
            button.MouseEnter += WebPostsEvents.MCOnMouseEnter;
            button.MouseLeave += WebPostsEvents.MCOnMouseLeave;

            return button;
        }
    }
}
