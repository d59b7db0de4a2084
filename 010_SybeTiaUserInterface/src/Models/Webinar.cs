/*
 * Adds a WPF card to the library Webinar model: GetView builds an optional image, a bold line with
 * the localized status and the tag, and the shortened title, all inside an unstyled button that
 * carries this object to the shared click handler. The status text is read from the current locale
 * by reflection, with the enum name as fallback.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Models;
using SybeTia.CLib;
using SybeTia.UserInterface.Events;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

namespace SybeTia.UserInterface.Models
{
    public class Webinar : SybeTia.CLib.Models.Webinar
    {
        public UIElement GetView()
        {
            Grid view = new()
            {
                Width = UIDesignOptions.GRID_CONTENT_ITEM_WIDTH,
                Height = Double.NaN,
                Margin = new Thickness(5)
            };

            view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });
            view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            view.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star) });

            // The image is skipped only when ImageUrl is null; an empty or malformed string still
            // reaches the Uri constructor and throws.
            if (this.ImageUrl != null)
            {
                Image image = new()
                {
                    Width = Double.NaN,
                };

                image.Source = new BitmapImage(new Uri(this.ImageUrl))
                {
                    DecodePixelWidth = UIDesignOptions.GRID_CONTENT_ITEM_WIDTH
                };

                Grid.SetRow(image, 0);
                view.Children.Add(image);
            }


            // GetName gives the member name of Status, or null for an undefined value, which
            // becomes an empty string.
            string status = (Enum.GetName(typeof(SybeTia.CLib.Const.WebinarStatus_e), this.Status) ?? string.Empty);
            string statusTitle = status;
            // Looks up a locale property named after the status: a member named Abc gives
            // ABC_STATUS_TITLE in the WEBINARS section. A missing or empty result keeps the raw
            // member name.
            var auxStatus = CLib.Helpers.ObjectHelper.GetPropertyValue(CCLib.Helpers.LocalesManager.CurrentLocale.SECTIONS.WEBINARS, status.ToUpper() + "_STATUS_TITLE") as string;
            if (auxStatus != null && !string.IsNullOrEmpty(auxStatus))
            {
                statusTitle = auxStatus;
            }

            // Example: status title T with tag X reads "T (X)", and with an empty tag just "T";
            // the whole line is then shortened to the title length limit.
            TextBlock nameLabel = new()
            {
                FontWeight = FontWeights.Bold,
                VerticalAlignment = VerticalAlignment.Stretch,
                Text = CCLib.Helpers.TextUtil.BeautifyTextTitle(
                    String.IsNullOrEmpty(this.Tag)
                        ? statusTitle : statusTitle + " (" + this.Tag + ")",
                    UIDesignOptions.GRID_CONTENT_ITEM_TITLE_MAXLENGTH)
            };

            Grid.SetRow(nameLabel, 1);
            view.Children.Add(nameLabel);

            TextBlock fullNameLabel = new()
            {
                FontWeight = FontWeights.SemiBold,
                VerticalAlignment = VerticalAlignment.Stretch,
                Text = CCLib.Helpers.TextUtil.BeautifyTextTitle(this.Title, UIDesignOptions.GRID_CONTENT_ITEM_TITLE_MAXLENGTH)
            };

            Grid.SetRow(fullNameLabel, 2);
            view.Children.Add(fullNameLabel);

            // Data is this object and ActionType is DefaultAction; the click goes to
            // OpenProcessUrlOrPathEvent, and hover uses the post-card handlers.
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
