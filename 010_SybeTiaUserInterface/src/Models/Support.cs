/*
 * Builds selectable product tiles from the license data this class inherits. Both views tag their
 * Grid with Support_Issue_ChangeSelectedProduct and the license's Product, the shape the issue
 * form's product handler reads from a selected item. Both also load the icon from the configured
 * web endpoint by the product's numeric value. GetView stacks a 96-pixel icon above the name,
 * while GetVerticalView puts a 32-pixel icon beside it.
 */
using SybeTia.CCLib.Storage;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

namespace SybeTia.UserInterface.Models
{
    public class Support : CLib.Models.License
    {
        /// <summary>
        /// Retorna a Visão da Licença para aplicações aonde os botões são em posição lateral;
        /// </summary>
        public UIElement GetView()
        {
            // A fixed 96 by 96 tile; the star row gives the icon whatever space the auto-sized
            // name row leaves.
            Grid LicensePresente = new Grid()
            {
                Height = 96,
                Width = 96,
                Tag = new MCUIControlTag()
                {
                    ActionType = CCLib.Const.EventActionType_e.Support_Issue_ChangeSelectedProduct,
                    Data = this.Product
                }
            };

            LicensePresente.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });
            LicensePresente.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            LicensePresente.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star) });

            //Título Produto
            TextBlock ProductButtonTextBlock = new TextBlock()
            {
                Width = double.NaN,
                Height = double.NaN,
                TextAlignment = TextAlignment.Center,
                Text = Enum.GetName(typeof(CLib.Const.Products_e), Product) ?? "",
                TextWrapping = TextWrapping.Wrap
            };

            // The name sits in the auto-sized lower row; for a Product value without a named
            // member Enum.GetName returns null, and the name stays empty.
            ProductButtonTextBlock.SetValue(Grid.RowProperty, 1);

            //ICO do Produto
            Image IconProduct = new Image()
            {
                Width = double.NaN,
                Height = double.NaN,
                Source = new BitmapImage(new Uri($"{StorageManager.Instance.CONFIGS.WEB_INNERVIEW_API_ENDPOINT}publicmedia/licenses/{(int)Product}.png"))
                {
                    DecodePixelWidth = 96,
                    DecodePixelHeight = 96
                }
            };
            // The URL is the endpoint followed directly by publicmedia/licenses/ and the product's
            // integer value, so a value of 5 gives publicmedia/licenses/5.png and the endpoint
            // needs a trailing slash; the DecodePixel sizes decode the image at tile size.
            IconProduct.SetValue(Grid.RowProperty, 0);

            LicensePresente.Children.Add(IconProduct);

            LicensePresente.Children.Add(ProductButtonTextBlock);

            return LicensePresente;
        }


        /// <summary>
        /// Retorna a Visão da Licença para aplicações aonde os botões são em posição inferior;
        /// </summary>
        public UIElement GetVerticalView()
        {
            // Width NaN lets the tile size to its content and container, while the height stays
            // fixed at 32.
            Grid LicensePresente = new Grid()
            {
                Height = 32,
                Width = double.NaN,
                Tag = new MCUIControlTag()
                {
                    ActionType = CCLib.Const.EventActionType_e.Support_Issue_ChangeSelectedProduct,
                    Data = this.Product
                }
            };

            LicensePresente.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star) });
            LicensePresente.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Auto) });
            LicensePresente.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });

            //Título Produto
            TextBlock ProductButtonTextBlock = new TextBlock()
            {
                Width = double.NaN,
                Height = double.NaN,
                TextAlignment = TextAlignment.Center,
                Text = " " + Enum.GetName(typeof(CLib.Const.Products_e), Product),
                VerticalAlignment = VerticalAlignment.Center,
                TextWrapping = TextWrapping.Wrap
            };

            // The text goes in the auto column and the icon in the star column. The leading space
            // keeps the name off the icon, and a Product without a named member shows only that
            // space, because concatenating null adds nothing.
            ProductButtonTextBlock.SetValue(Grid.ColumnProperty, 1);

            //ICO do Produto
            Image IconProduct = new Image()
            {
                Width = double.NaN,
                Height = double.NaN,
                Source = new BitmapImage(new Uri($"{StorageManager.Instance.CONFIGS.WEB_INNERVIEW_API_ENDPOINT}publicmedia/licenses/{(int)Product}.png"))
                {
                    DecodePixelWidth = 32,
                    DecodePixelHeight = 32
                }
            };

            // Same icon URL as GetView, decoded at 32 pixels.
            IconProduct.SetValue(Grid.ColumnProperty, 0);

            LicensePresente.Children.Add(IconProduct);

            LicensePresente.Children.Add(ProductButtonTextBlock);

            return LicensePresente;
        }
    }
}
