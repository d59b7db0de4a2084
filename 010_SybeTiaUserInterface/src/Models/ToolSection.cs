/*
 * Builds the square button used to pick one tool section. The button's Tag pairs the
 * Tool_SectionChange action with the section id and the parent identifier. The section's enum name
 * drives three lookups: the localized title, the control name and the icon resource key. A section
 * with no localized title or no icon falls back to its enum name and to a text-only button.
 */
using System;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface.Events;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SybeTia.UserInterface.Models
{
    public class ToolSection
    {
        /// <summary>
        /// Both properties are required, so each object initializer must set them. Together they
        /// form the Tag data read on section change.
        /// </summary>
        public required ToolsSections_e Id { get; set; }

        public required String parentId { get; set; }

        public Button GetView()
        {
            // The size is fixed at 80 by 80 with a 5-pixel margin, so a panel of sections lines up
            // as a grid of equal tiles.
            Button button = new Button
            {
                BorderBrush = UIDesignOptions.MainThemeColor,
                Margin = new Thickness(5),
                Width = 80,
                Height = 80,
                UseLayoutRounding = false,
                VerticalAlignment = VerticalAlignment.Bottom,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.Tool_SectionChange,
                    Data = Id,
                    ParentIdentifier = parentId
                }
            };

            var exp = new Grid
            {
                Width = Double.NaN,
                Height = Double.NaN
            };

            exp.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Star)
            });

            exp.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Auto)
            });

            var temp = LocalesManager.CurrentLocale.SECTIONS.TOOLS.SECTIONS;

            // For an id without an enum name, "Undefined" feeds the title, the control name and
            // the icon key alike.
            String name = Enum.GetName(typeof(ToolsSections_e), Id) ?? "Undefined";
            String title = name;

            // Looks up the localized title by property name, e.g. Favourite gives FAVOURITE_TITLE;
            // if the lookup returns nothing or an empty string, the enum name stays as the title.
            var dynamicResult = ObjectHelper.GetPropertyValue(temp, name.ToUpper() + "_TITLE");

            if (dynamicResult is String titleReal && !String.IsNullOrEmpty(titleReal))
            {
                title = titleReal;
            }

            // The name is the enum name with a prefix, so Favourite gives btnToolsFavourite.
            button.Name = "btnTools" + name;

            // The icon key is lowercase, e.g. Favourite gives pane_favourite_black; if the key is
            // missing, the button shows text only.
            var sectionIcon = Icons.ResourceManager.GetObject("pane_" + name.ToLower() + "_black");

            if (sectionIcon != null)
            {
                var icon = new Image
                {
                    Height = 56,
                    Width = Double.NaN,
                    Source = ((byte[])sectionIcon).ToImageBitmapimage(),
                    HorizontalAlignment = HorizontalAlignment.Stretch,
                    VerticalAlignment = VerticalAlignment.Stretch
                };

                Grid.SetRow(icon, 0);

                exp.Children.Add(icon);
            }

            var text = new TextBlock
            {
                FontSize = 12,
                HorizontalAlignment = HorizontalAlignment.Center,
                Text = title
            };

            Grid.SetRow(text, 1);

            exp.Children.Add(text);

            button.Content = exp;

            // Values set directly above, such as BorderBrush, Width and Margin, are local values
            // and take precedence over any setters in this style.
            button.Style = UIDesignOptions.ButtonsNoStyleNoBorder;

            return button;
        }
    }
}
