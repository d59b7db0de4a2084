/*
 * Builds a 32-pixel-high row for a product that is not listed, with the product's icon on the left
 * and its enum name on the right. The row's Tag pairs the product with the
 * Support_Issue_ChangeSelectedProduct action, so a click handler can read which product was
 * picked. Each call builds a new element tree.
 */
using System;
using SybeTia.CCLib.Models;
using SybeTia.UserInterface.Events;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Models
{
    public class NotListedProduct : CCLib.Models.NotListedProduct
    {
        public UIElement GetView()
        {
            // A Width of NaN is WPF's Auto, so the row stretches with its container while its
            // height stays fixed at 32.
            Grid grid = new Grid()
            {
                Height = 32,
                Width = Double.NaN,

                Tag = new MCUIControlTag()
                {
                    ActionType = CCLib.Const.EventActionType_e.Support_Issue_ChangeSelectedProduct,
                    Data = this.Product
                }
            };

            // The star column 0 holds the icon and takes whatever width is left. The Auto column 1
            // sizes to the title.
            grid.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(1, GridUnitType.Star)
            });

            grid.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(1, GridUnitType.Auto)
            });

            grid.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Star)
            });

            // Enum.GetName returns null for an unnamed value, and concatenating null leaves only
            // the leading space.
            TextBlock title = new TextBlock()
            {
                Width = Double.NaN,
                Height = Double.NaN,

                TextAlignment = TextAlignment.Center,
                Text = " " + Enum.GetName(typeof(CLib.Const.Products_e), this.Product),
                VerticalAlignment = VerticalAlignment.Center,
                TextWrapping = TextWrapping.Wrap,
            };

            Grid.SetColumn(title, 1);

            Image icon = new Image()
            {
                Width = Double.NaN,
                Height = Double.NaN,
            };

            // The resource key is the product's numeric value as text, so a value of 3 looks up
            // "3". A missing or empty entry leaves the icon without a source.
            byte[] iconData = CLib.ProductsIcon.ResourceManager.GetObject(((int)this.Product).ToString()) as byte[];
            if (iconData != null && iconData.Length > 0)
            {
                using (var ms = new System.IO.MemoryStream(iconData))
                {
                    var bitmap = new System.Windows.Media.Imaging.BitmapImage();
                    bitmap.BeginInit();
                    bitmap.StreamSource = ms;
                    // OnLoad decodes the whole stream inside EndInit, so the MemoryStream can be
                    // disposed when the using block ends. Decoding at 64 pixels keeps the cached
                    // bitmap small.
                    bitmap.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                    bitmap.DecodePixelWidth = 64;
                    bitmap.DecodePixelHeight = 64;
                    bitmap.EndInit();
                    bitmap.Freeze();

                    icon.Source = bitmap;
                }
            }

            Grid.SetColumn(icon, 0);

            grid.Children.Add(icon);
            grid.Children.Add(title);

            return grid;
        }
    }
}
