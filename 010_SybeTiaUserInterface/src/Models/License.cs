/*
 * Builds a license card in a two-row, two-column Grid. A 64-pixel product icon spans both rows on
 * the left; on the right are the product and entity names, and below them a maintenance line made
 * of a label, a coloured signal icon and the days left. SatusImageBytes maps MaintanceDaysLeft to
 * one of five signal icons and treats int.MinValue as meaning no maintenance applies. The Grid's
 * tag points back at this license.
 */
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.CLib.Const;
using System;
using ProductsIcon = SybeTia.CLib.ProductsIcon;
using SybeTia.UserInterface.Events;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using System.IO;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Const;

namespace SybeTia.UserInterface.Models
{
    public class License : SybeTia.CLib.Models.License
    {
        /// <summary>
        /// Returns the image bytes of the signal icon for the maintance status
        /// </summary>
        public byte[] SatusImageBytes
        {
            // The thresholds are: int.MinValue gives gray, more than 60 gives green, 31–60 yellow,
            // 1–30 orange, and 0 or less red. For example, 45 gives yellow and 0 gives red. The
            // sentinel is checked first because it would otherwise fall into the red branch.
            get
            {
                /// maintance not related to lic
                if (this.MaintanceDaysLeft == int.MinValue)
                {
                    return Icons.gray_signal;
                }

                if (this.MaintanceDaysLeft > 60)
                {
                    return Icons.green_signal;
                }
                else if (this.MaintanceDaysLeft > 30)
                {
                    return Icons.yellow_signal;
                }
                else if (this.MaintanceDaysLeft > 0)
                {
                    return Icons.orange_signal;
                }
                return Icons.red_signal;
            }
        }


        /// <summary>
        /// Returns the WPF <see cref="Grid"/> view for this license
        /// </summary>
        public UIElement GetView()
        {
            Grid grid = new Grid
            {
                Height = double.NaN,
                Width = double.NaN,
                Margin = new Thickness(5),
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.None,
                    Data = this
                }
            };

            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            // Column 0 is a fixed 96 px so the 64 px icon sits centred with space around it.
            // Column 1 sizes to its content.
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(96, GridUnitType.Pixel) });
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Auto) });

            // product image view
            Image image = new Image()
            {
                Width = 64,
                Height = 64,
                HorizontalAlignment = HorizontalAlignment.Center,
                VerticalAlignment = VerticalAlignment.Center,
                ToolTip = this.ProductName
            };

            int product_id = (int)this.Product;
            // The icon key is the product's numeric value as text, the same scheme used for issue
            // rows. A missing or empty entry leaves the image without a Source.
            var o = ProductsIcon.ResourceManager.GetObject($"{product_id}");
            if (o is byte[] b && b.Length > 0)
            {
                using (var stream = new MemoryStream(b))
                {
                    var logo = new BitmapImage();
                    logo.BeginInit();
                    logo.StreamSource = stream;
                    // OnLoad decodes during EndInit, so the stream can be disposed right after.
                    // Freeze makes the bitmap read-only.
                    logo.CacheOption = BitmapCacheOption.OnLoad;
                    logo.DecodePixelHeight = 64;
                    logo.DecodePixelWidth = 64;
                    logo.EndInit();
                    logo.Freeze();

                    image.Source = logo;
                }
            }
            Grid.SetRow(image, 0);
            // Spanning both rows keeps the icon beside both the name block and the maintenance
            // line.
            Grid.SetRowSpan(image, 2);

            // text info
            TextBlock info = new TextBlock()
            {
                Text = this.ProductName + Environment.NewLine + "(" + this.Entity?.Name + ")",
                FontWeight = FontWeights.SemiBold,
                Margin = new Thickness(5),
                TextWrapping = TextWrapping.Wrap,
                VerticalAlignment = VerticalAlignment.Stretch,
                HorizontalAlignment = HorizontalAlignment.Stretch,
            };
            Grid.SetRow(info, 0);
            Grid.SetColumn(info, 1);


            // maintance status view
            StackPanel maintance = new StackPanel()
            {
                Margin = new Thickness(5),
                Orientation = Orientation.Horizontal,
                VerticalAlignment = VerticalAlignment.Stretch,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Width = double.NaN,
                Height = double.NaN
            };

            TextBlock maintance_label = new TextBlock()
            {
                Width = double.NaN,
                Height = double.NaN,
                TextWrapping = TextWrapping.Wrap,
                FontWeight = FontWeights.Light,
                VerticalAlignment = VerticalAlignment.Center,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Text = LocalesManager.CurrentLocale.SECTIONS.LICENSES.MAINTANCE_SERVICE_TITLE + ": "
            };

            // image
            Image maintance_image = new Image()
            {
                Width = maintance_label.FontSize,
                Height = maintance_label.FontSize,
                VerticalAlignment = VerticalAlignment.Center,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Source = this.SatusImageBytes.ToImageBitmapimage()
            };

            // label
            TextBlock maintance_text = new TextBlock()
            {
                Width = double.NaN,
                Height = double.NaN,
                FontWeight = FontWeights.Light,
                VerticalAlignment = VerticalAlignment.Center,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Text = $"{(this.MaintanceDaysLeft < 0 ? 0 : this.MaintanceDaysLeft)} {LocalesManager.CurrentLocale.SECTIONS.LICENSES.MAINTANCE_SERVICE_DAYS_LEFT}"
            };

            maintance.Children.Add(maintance_label);
            maintance.Children.Add(maintance_image);
            maintance.Children.Add(maintance_text);

            Grid.SetRow(maintance, 1);
            Grid.SetColumn(maintance, 1);

            // adding all final grid
            grid.Children.Add(image);
            // The image is added first, but Row/Column/RowSpan were already set, so the adding
            // order does not affect the layout.
            grid.Children.Add(info);
            grid.Children.Add(maintance);

            return grid;
        }
    }
}
