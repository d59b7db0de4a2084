/*
 * Renders a solution entry as a title, with an optional description, inside a button that opens
 * the entry's URL when one is set. When the entry has children, the title becomes the header of an
 * Expander whose content lists each child's own view, built recursively. GetSearchKeywords walks
 * the same child tree and joins the titles and descriptions into one search string. Children are
 * converted to this derived type through ObjectHelper before their methods are used.
 */
using System;
using SybeTia.CCLib.Models;
using SybeTia.UserInterface.Events;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SybeTia.UserInterface.Models
{
    public class Solution : CLib.Models.Solution
    {
        public UIElement GetView()
        {
            // The outer grid carries the solution itself with no action, so code walking the
            // visual tree can find the model behind the element.
            Grid builtTitleGrid = new Grid()
            {
                Width = Double.NaN,
                Height = Double.NaN,
                Tag = new MCUIControlTag()
                {
                    ActionType = CCLib.Const.EventActionType_e.None,
                    Data = this
                }
            };

            builtTitleGrid.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(1, GridUnitType.Star)
            });

            builtTitleGrid.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Star)
            });

            Grid titleContainer = new Grid()
            {
                Width = Double.NaN,
                Height = Double.NaN,
            };

            titleContainer.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(1, GridUnitType.Star)
            });

            titleContainer.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Auto)
            });

            titleContainer.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Auto)
            });

            TextBlock titleText = new TextBlock()
            {
                FontWeight = FontWeights.SemiBold,
                Text = this.Title,
                Width = Double.NaN,
                Height = Double.NaN,
            };

            Grid.SetRow(titleText, 0);
            titleContainer.Children.Add(titleText);

            // The description row is added only when the description contains a non-whitespace
            // character. Otherwise row 1 stays empty and, being Auto, takes no height.
            if (!String.IsNullOrEmpty(this.Description) && !String.IsNullOrWhiteSpace(this.Description))
            {
                TextBlock descriptionText = new TextBlock
                {
                    FontWeight = FontWeights.Light,
                    FontSize = 11,
                    Text = this.Description,
                    Width = Double.NaN,
                    Height = Double.NaN
                };
                Grid.SetRow(descriptionText, 1);
                titleContainer.Children.Add(descriptionText);
            }

            // With no URL, both Style and BorderBrush are null, so the wrapper border looks plain
            // and nothing marks the entry as clickable.
            var openButton = new Border
            {
                Style = this.URL is not null ? UIDesignOptions.BorderInLineStyle : null,
                BorderBrush = this.URL != null ? UIDesignOptions.MainThemeColor : null
            };

            // With a URL, the button gets a one-pixel light gray bottom line and a DefaultAction
            // tag carrying the URL. Without one, it has no border and a null Tag.
            var button = new Button()
            {
                Style = UIDesignOptions.ButtonsNoStyleDynamicBorder,
                BorderBrush = Brushes.LightGray,
                BorderThickness = this.URL != null ? new Thickness(0, 0, 0, 1) : new Thickness(0),
                Background = null,
                HorizontalAlignment = HorizontalAlignment.Left,
                FontWeight = FontWeights.Bold,

                Width = Double.NaN,
                Height = Double.NaN,

                Content = titleContainer,
                Tag = this.URL == null ? null : new MCUIControlTag()
                {
                    ActionType = CCLib.Const.EventActionType_e.DefaultAction,
                    Data = this.URL
                }
            };

            if (this.URL != null)
            {
                // The handler is attached only when a URL exists, so clicking an entry without a
                // URL does nothing.
                button.Click += GeneralEvents.OpenProcessUrlOrPathEvent;
            }

            openButton.Child = button;

            Grid.SetRow(openButton, 0);
            Grid.SetColumn(openButton, 0);

            builtTitleGrid.Children.Add(openButton);

            // A leaf solution returns the bare title grid. A parent solution returns an Expander
            // with that grid as its header and its children indented 20 pixels.
            if (this.Childs.Length > 0)
            {
                var childs = new StackPanel()
                {
                    Height = Double.NaN,
                    Orientation = Orientation.Vertical,
                    Width = Double.NaN,
                    Margin = new Thickness(20, 2, 2, 2),
                };

                Expander expander = new Expander()
                {
                    Width = Double.NaN, 
                    Height = Double.NaN, 
                    Header = builtTitleGrid, 
                    Content = childs
                };

                foreach (CLib.Models.Solution x in this.Childs)
                {
                    // GetView recurses here, so the nesting depth of the Expanders follows the
                    // depth of the Childs tree. A child that cannot be converted is skipped, and
                    // only a debug line records it.
                    Solution? convertedType = CLib.Helpers.ObjectHelper.GetConvertedObject<Solution>(x);

                    if (convertedType != null)
                    {
                        childs.Children.Add(convertedType.GetView());
                    }
                    else
                    {
                        Debug.WriteLine("Solution::GetView: Impossible to cast 'SybeTia.UserInterface.Models.Solution'");
                    }
                }

                return expander;
            }
            
            return builtTitleGrid;
        }

        public string GetSearchKeywords()
        {
            // build childs keywords
            string childsKeywords = string.Empty;

            // Each child is converted to this derived Solution, as in GetView; a child that
            // fails to convert is skipped.
            foreach (CLib.Models.Solution x in this.Childs)
            {
                Solution? convertedType = CLib.Helpers.ObjectHelper.GetConvertedObject<Solution>(x);
                // The null-conditional adds nothing for a failed conversion, because appending
                // null to a string appends nothing.
                childsKeywords += convertedType?.GetSearchKeywords();
            }

            // A null description interpolates as empty. For example, title "A" and description "B"
            // with one child titled "C" (no description, no children) gives " A B " followed by "
            // C  ", that is " A B  C  ".
            return $" {this.Title} {this.Description} {childsKeywords}";
        }
    }
}
