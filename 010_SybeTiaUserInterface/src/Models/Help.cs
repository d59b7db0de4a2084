/*
 * Renders a help topic, and all topics below it, as nested bordered blocks. Each block has three
 * rows: the title in a bordered button, the Content text, and a vertical panel of child views.
 * GetView and GetChildsView call each other, so the nesting depth follows the depth of the Childs
 * tree. Each child is copied field by field into a new instance of this UI subclass so that
 * GetView can be called on it.
 */
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.UserInterface.Events;
using Newtonsoft.Json;
using SolidWorks.Interop.swconst;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Button = System.Windows.Controls.Button;
using Control = System.Windows.Controls.Control;
using Point = System.Windows.Point;

namespace SybeTia.UserInterface.Models
{
    internal class Help: SybeTia.CLib.Models.Help
    {
        public Border GetView()
        {
            Grid grid = new Grid();

            // The three auto rows are the title, the content and the children. Row 2 stays empty
            // for a topic without children.
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });

            // The title is shown inside a style-less Button, and no Click handler is attached to
            // it.
            Border border = new Border
            {
                HorizontalAlignment = HorizontalAlignment.Left,
                Style = UIDesignOptions.BorderInLineStyle,
                BorderBrush = UIDesignOptions.MainThemeColor,
                Child = new Button()
                {
                    Style = UIDesignOptions.ButtonsNoStyleNoBorder,
                    Content = this.Title
                }
            };

            Grid.SetRow(border, 0);

            grid.Children.Add(border);

            // TextBlock defaults to no wrapping, so each line of Content stays on one line and is
            // not wrapped to the available width.
            var textBlock = new TextBlock()
            {
                Width = double.NaN,
                Height = double.NaN,
                Text = this.Content
            };

            ContentControl contentControl = new ContentControl()
            {
                Content = textBlock
            };
            Grid.SetRow(contentControl, 1);

            grid.Children.Add(contentControl);

            // Childs must be non-null here. An empty array skips the children row entirely.
            if (this.Childs.Length > 0)
            {
                List<Help> help_childs = new List<Help>();
                foreach (var c in this.Childs)
                {
                    // Childs is copied as the same reference, so each copy carries its own
                    // subtree, and its GetView repeats this step one level deeper.
                    help_childs.Add(new Help()
                    {
                        Title = c.Title,
                        Childs = c.Childs,
                        ID = c.ID,
                        Keywords = c.Keywords,
                        Content = c.Content
                    });
                }

                var grid_childs = GetChildsView(help_childs);
                Grid.SetRow(grid_childs, 2);
                grid.Children.Add(grid_childs);
            }


            // Each level adds its own 0.5 gray border, so a topic two levels deep sits inside
            // three nested outlines.
            return new Border()
            {
                BorderThickness = new Thickness(.5),
                Background = Brushes.Transparent,
                BorderBrush = Brushes.Gray,
                Child = grid
            };
        }

        /// <summary>
        /// The child views are added in list order. An empty list returns an empty panel.
        /// </summary>
        public static StackPanel GetChildsView(List<Help> childs)
        {
            StackPanel panel = new StackPanel
            {
                Orientation = Orientation.Vertical,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                VerticalAlignment = VerticalAlignment.Stretch,
                Margin = new Thickness(.5),
            };

            foreach (var child in childs)
            {
                panel.Children.Add(child.GetView());
            }

            return panel;
        }
    }
}
