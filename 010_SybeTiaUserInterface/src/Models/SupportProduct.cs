/*
 * Builds a fixed 96 by 96 tile for a licensed product, with the product icon filling the upper row
 * and its name centred beneath it. The tile's Tag carries the product with the
 * Support_Issue_ChangeSelectedProduct action, the same pairing used by the not-listed product
 * rows.
 */
using System;
using SybeTia.CCLib.Models;
using SybeTia.UserInterface.Events;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Models
{
    public class SupportProduct : CLib.Models.License
    {
        public UIElement GetView()
        {
            Grid grid = new Grid()
            {
                Height = 96,
                Width = 96,

                Tag = new MCUIControlTag()
                {
                    ActionType = CCLib.Const.EventActionType_e.Support_Issue_ChangeSelectedProduct,
                    Data = this.Product
                }
            };

            // The star row 0 gives the icon all height the caption does not need. The Auto row 1
            // sizes to the possibly wrapped name.
            grid.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Star)
            });

            grid.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Auto)
            });

            grid.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(1, GridUnitType.Star)
            });

            // An unnamed enum value falls back to an empty caption rather than null.
            TextBlock title = new TextBlock()
            {
                Width = Double.NaN,
                Height = Double.NaN,

                TextAlignment = TextAlignment.Center,
                Text = Enum.GetName(typeof(CLib.Const.Products_e), this.Product) ?? "",
                TextWrapping = TextWrapping.Wrap,
            };

            Grid.SetRow(title, 1);

            Image icon = new Image()
            {
                Width = Double.NaN,
                Height = Double.NaN,
            };

            // The key is the product's numeric value as text. When the entry is missing or empty,
            // the tile shows only the caption.
            byte[] iconData = CLib.ProductsIcon.ResourceManager.GetObject(((int)this.Product).ToString()) as byte[];
            if (iconData != null && iconData.Length > 0)
            {
                using (var ms = new System.IO.MemoryStream(iconData))
                {
                    var bitmap = new System.Windows.Media.Imaging.BitmapImage();
                    bitmap.BeginInit();
                    bitmap.StreamSource = ms;
                    // OnLoad reads the whole stream during EndInit, so the stream can be disposed
                    // afterwards. Decoding at 96 pixels matches the tile size.
                    bitmap.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad;
                    bitmap.DecodePixelWidth = 96;
                    bitmap.DecodePixelHeight = 96;
                    bitmap.EndInit();
                    bitmap.Freeze();

                    icon.Source = bitmap;
                }
            }

            Grid.SetRow(icon, 0);

            grid.Children.Add(icon);
            grid.Children.Add(title);

            return grid;
        }
    }
}
