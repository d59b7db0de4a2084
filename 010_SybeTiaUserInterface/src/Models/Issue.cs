/*
 * Builds one row of the support-issues list. The row is a five-column Grid with the product icon,
 * the title and description, the date, an optional action button and the status, placed inside a
 * border that draws a line under the row. The product and status icons are read as byte arrays
 * from resource managers keyed by the numeric product id and the status name, then decoded into
 * frozen bitmaps. Status decides the status colour and localized label, the title colouring, and
 * which action button is shown: remote access for Opened, the evaluation form for Evaluation, none
 * otherwise. GetSearchKeywords gives the words of the title and description for searching.
 */
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.UserInterface.Events;
using ProductsIcon = SybeTia.CLib.ProductsIcon;
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Threading;
using SybeTia.CCLib.Const;

namespace SybeTia.UserInterface.Models
{
    public class Issue: SybeTia.CLib.Models.Issue
    {
        /// <summary>
        /// The action the requester asks for, as typed in the new-issue form.
        /// </summary>
        public string ActionRequested { get; set; } = string.Empty;

        public Border GetView()
        {
            // The outer border's tag points back at this issue, so code holding the row element
            // can recover the model.
            Border mainBorder = new Border() 
            {
                Height = double.NaN,
                Width = double.NaN,
                Style = UIDesignOptions.BorderInLineStyle,
                Background = Brushes.Transparent,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.None,
                    Data = this
                }
            };

            // The border is only 1 px at the bottom, which draws a light separator line between
            // stacked rows.
            Border lineBorder = new Border
            {
                Background = Brushes.Transparent,
                BorderThickness = new Thickness(0, 0, 0, 1),
                BorderBrush = Brushes.LightGray
            };

            var grid = new Grid
            {
                HorizontalAlignment = HorizontalAlignment.Stretch,
                VerticalAlignment = VerticalAlignment.Stretch,
                Margin = new Thickness(4, 6, 4, 6)
            };

            // The columns hold the icon (35), the text (star), the date (120), the button (45) and
            // the status (140). Only the star column shrinks, so long titles are cut off with an
            // ellipsis instead of pushing the other columns.
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(35) });
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(120) });
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(45) });
            grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(140) });

            // The enum's numeric value becomes the resource key. For example, a product whose
            // underlying value is 3 looks up the key "3".
            int product_id = (int)this.RelatedProduct;
            // ResourceManager.GetObject returns null for a key it does not have. In that case the
            // pattern below fails and the image keeps no Source.
            var o = ProductsIcon.ResourceManager.GetObject($"{product_id}");

            Image image = new Image
            {
                Height = UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL,
                Width = UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL,
                Stretch = Stretch.Uniform,
                ToolTip = this.RelatedProductName
            };

            // The pattern checks the type and rejects an empty array in one step.
            if (o is byte[] b && b.Length > 0)
            {
                using (var stream = new MemoryStream(b))
                {
                    var logo = new BitmapImage();
                    logo.BeginInit();
                    logo.StreamSource = stream;
                    // With OnLoad, EndInit reads the whole stream, so disposing the MemoryStream
                    // when the using block ends does not break the bitmap. Freeze then makes the
                    // bitmap read-only.
                    logo.CacheOption = BitmapCacheOption.OnLoad;
                    logo.DecodePixelHeight = UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL;
                    logo.DecodePixelWidth = UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL;
                    logo.EndInit();
                    logo.Freeze();

                    image.Source = logo;
                }
            }

            Grid.SetColumn(image, 0);

            StackPanel middleStack = new StackPanel
            {
                Orientation = Orientation.Vertical,
                VerticalAlignment = VerticalAlignment.Center,
                Margin = new Thickness(8, 0, 8, 0)
            };

            // No wrapping plus character ellipsis keeps each row to one line. The tooltip shows
            // the full text that may have been cut off.
            var title = new TextBlock
            {
                Text = this.Title,
                FontWeight = FontWeights.SemiBold,
                TextWrapping = TextWrapping.NoWrap,
                TextTrimming = TextTrimming.CharacterEllipsis,
                ToolTip = this.Title
            };

            var description = new TextBlock
            {
                Text = this.Description,
                Foreground = Brushes.Gray,
                FontSize = 11,
                TextWrapping = TextWrapping.NoWrap,
                TextTrimming = TextTrimming.CharacterEllipsis,
                ToolTip = this.Description
            };

            middleStack.Children.Add(title);
            middleStack.Children.Add(description);
            Grid.SetColumn(middleStack, 1);

            TextBlock dateText = new TextBlock
            {
                Text = (this.ScheduledDate ?? this.RegistryDate).ToString("dd/MM/yyyy HH:mm"),
                VerticalAlignment = VerticalAlignment.Center,
                HorizontalAlignment = HorizontalAlignment.Left,
                Foreground = Brushes.Gray,
                FontSize = 11,
                TextWrapping = TextWrapping.NoWrap
            };

            Grid.SetColumn(dateText, 2);

            StackPanel statusStack = new StackPanel
            {
                Orientation = Orientation.Horizontal,
                VerticalAlignment = VerticalAlignment.Center,
                HorizontalAlignment = HorizontalAlignment.Left,
                Margin = new Thickness(8, 0, 0, 0)
            };

            // The status key is the enum name produced by interpolation; for example,
            // IssueStatus_e.Closed gives "Closed". The "as" cast yields null for a missing key or
            // an entry that is not a byte array, and then no icon is added.
            var resources = SybeTia.CCLib.Icons.ResourceManager;
            var statusBytes = resources.GetObject($"{this.Status}") as byte[];
            if (statusBytes != null && statusBytes.Length > 0)
            {
                using (var stream = new MemoryStream(statusBytes))
                {
                    var logo = new BitmapImage();
                    logo.BeginInit();
                    logo.StreamSource = stream;
                    logo.CacheOption = BitmapCacheOption.OnLoad;
                    // The status icon is decoded and shown at a fixed 16×16, unlike the product
                    // icon, which follows BORDER_LINE_HEIGHT_PIXEL.
                    logo.DecodePixelHeight = 16;
                    logo.DecodePixelWidth = 16;
                    logo.EndInit();
                    logo.Freeze();

                    statusStack.Children.Add(new Image
                    {
                        Source = logo,
                        Width = 16,
                        Height = 16,
                        Stretch = Stretch.Uniform,
                        Margin = new Thickness(0, 0, 5, 0),
                        ToolTip = this.StatusName
                    });
                }
            }

            var statusText = new TextBlock
            {
                VerticalAlignment = VerticalAlignment.Center,
                HorizontalAlignment = HorizontalAlignment.Left,
                TextWrapping = TextWrapping.NoWrap,
                FontWeight = FontWeights.SemiBold,
                FontSize = 11
            };

            // Each known status gets its own colour and localized label. Any other value leaves
            // the label empty in black, so the status column shows at most the icon.
            switch (this.Status)
            {
                case IssueStatus_e.Opened:
                    statusText.Foreground = Brushes.DarkBlue;
                    statusText.Text = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUES_LIST.STATUS_OPENED;
                    break;
                case IssueStatus_e.Evaluation:
                    statusText.Foreground = Brushes.DarkOrange;
                    statusText.Text = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUES_LIST.STATUS_EVALUATION;
                    break;
                case IssueStatus_e.Closed:
                    statusText.Foreground = Brushes.ForestGreen;
                    statusText.Text = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUES_LIST.STATUS_CLOSED;
                    break;
                case IssueStatus_e.Cancelled:
                    statusText.Foreground = Brushes.Gray;
                    statusText.Text = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUES_LIST.STATUS_CANCELLED;
                    break;
                case IssueStatus_e.Processing:
                    statusText.Foreground = Brushes.CornflowerBlue;
                    statusText.Text = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUES_LIST.STATUS_PROCESSING;
                    break;
                default:
                    statusText.Foreground = Brushes.Black;
                    break;
            }

            statusStack.Children.Add(statusText);
            Grid.SetColumn(statusStack, 4);

            // The button is built for every ticket but added to the grid only for Opened and
            // Evaluation, the only cases that give it a style, tag and handler.
            Button actionButton = new Button
            {
                Height = 28,
                Width = 35,
                Margin = new Thickness(0),
                HorizontalAlignment = HorizontalAlignment.Left,
                VerticalAlignment = VerticalAlignment.Center
            };

            // Each build creates a new GUID Identifier, so two rows or two rebuilds of the same
            // issue never share one. For Opened, Data is the configured support file path.
            if (this.Status == IssueStatus_e.Opened)
            {
                actionButton.Style = UIDesignOptions.ButtonSupportTeamViewer;
                actionButton.Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.Support_Issue_OpenRemoteAccess,
                    Identifier = Guid.NewGuid().ToString(),
                    Data = StorageManager.Instance.CONFIGS.SUPPORT_FILE_PATH
                };
                actionButton.Click += GeneralEvents.OpenProcessUrlOrPathEvent;
            }
            else if (this.Status == IssueStatus_e.Evaluation)
            {
                // The URL is the endpoint followed directly by "Issue/{Id}/SubmitEvaluation", so
                // the endpoint must end with a slash. For example, endpoint "E/" and Id 42 give
                // "E/Issue/42/SubmitEvaluation".
                actionButton.Style = UIDesignOptions.ButtonSupportEvaluateForm;
                actionButton.Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.Support_Issue_EvaluateForm,
                    Identifier = Guid.NewGuid().ToString(),
                    Data = $"{StorageManager.Instance.CONFIGS.WEB_INNERVIEW_API_ENDPOINT}Issue/{this.Id}/SubmitEvaluation"
                };
                // This handler is different from the Opened case: the tag's Data here is the form
                // URL, not a file path.
                actionButton.Click += GeneralEvents.OpenAppInnerViewWindow;
            }

            Grid.SetColumn(actionButton, 3);

            // Closed and Cancelled grey out both texts. For other statuses, a non-empty
            // SupportTeamTimeExecutions turns the title dark blue, which needs that collection to
            // be non-null.
            if (this.Status is IssueStatus_e.Closed or IssueStatus_e.Cancelled)
            {
                title.Foreground = Brushes.Gray;
                description.Foreground = Brushes.Gray;
            }
            else if (this.SupportTeamTimeExecutions.Count > 0)
            {
                title.Foreground = Brushes.DarkBlue;
            }

            // The order in which children are added does not change their placement, because the
            // columns were set through the attached Grid.Column values above.
            grid.Children.Add(dateText);
            grid.Children.Add(image);
            grid.Children.Add(middleStack);
            grid.Children.Add(statusStack);

            if (this.Status is IssueStatus_e.Opened or IssueStatus_e.Evaluation)
            {
                grid.Children.Add(actionButton);
            }

            lineBorder.Child = grid;
            mainBorder.Child = lineBorder;
            return mainBorder;
        }

        /// <summary>
        /// The title and description are joined with a space and split on single spaces, so
        /// repeated spaces give empty entries. For example, Title "Bad  mesh" and Description
        /// "crash" give "Bad", "", "mesh" and "crash". A null part counts as an empty string in the
        /// concatenation.
        /// </summary>
        public string[] GetSearchKeywords()
        {
            return (this.Title + " " + this.Description).Split(" ");
        }

    }
}
