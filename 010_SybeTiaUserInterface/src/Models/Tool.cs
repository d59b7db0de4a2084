/*
 * Renders one tool as a row nested three deep. The outer Border carries the tool in its Tag. An
 * inner Border draws a light gray bottom line. A grid holds the default icon, the title and up to
 * four fixed-width action buttons. Each button's Tag holds the tool and a fresh GUID, and the
 * ToolEvents handlers attached here react to clicks and hover. A collapsed TabControl in a second
 * row carries two tab items tagged with MCUIToolTab_e values. The open and config buttons, and the
 * click-anywhere-to-run behaviour, appear only when the tool's status is Ready.
 */
using System;
using System.Linq;
using Microsoft.Win32;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.UserInterface.Events;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SybeTia.UserInterface.Models
{
    public class Tool : CLib.Models.Tool
    {        
        /// <summary>
        /// Holds a tab state of the same enum type that the two tab items carry in their tags.
        /// </summary>
        public MCUIToolTab_e CurrentTabStatus;

        /// <summary>
        /// True when AssociatedSections contains Favourite; the filter and Contains test the same
        /// thing.
        /// </summary>
        public bool IsFavourite => (from x in this.AssociatedSections
                                        where ToolsSections_e.Favourite == x
                                        select x).ToList().Contains(ToolsSections_e.Favourite);

        public Border GetView()
        {
            Border border = new Border();
            border.Tag = new MCUIControlTag()
            {
                ActionType = EventActionType_e.None,
                Data = this
            };

            // This inner Border draws the row's bottom separator line. The outer border keeps the
            // model Tag and the inline style.
            Border button = new Border()
            {
                Background = Brushes.Transparent,
                BorderThickness = new Thickness(0, 0, 0, 1),
                BorderBrush = Brushes.LightGray,
            };

            // General graphic settings
            border.Height = Double.NaN;
            border.Width = Double.NaN;
            border.Style = UIDesignOptions.BorderInLineStyle;
            border.Background = Brushes.Transparent;


            // Create first section
            Grid main = new Grid();
            // Column layout: 50 pixels for the icon, a star column for the title, and then four
            // equal pixel columns for open, config, info and favourite (columns 2 to 5).
            main.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(50, GridUnitType.Pixel)
            });

            main.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(1, GridUnitType.Star)
            });

            main.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL, GridUnitType.Pixel)
            });

            main.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL, GridUnitType.Pixel)
            });

            main.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL, GridUnitType.Pixel)
            });

            main.ColumnDefinitions.Add(new ColumnDefinition()
            {
                Width = new GridLength(UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL, GridUnitType.Pixel)
            });

            // Row 0 holds the header line. Row 1 holds the tab control, which takes no height
            // while collapsed.
            main.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Auto)
            });

            main.RowDefinitions.Add(new RowDefinition()
            {
                Height = new GridLength(1, GridUnitType.Auto)
            });


            Image toolIcon = new Image()
            {
                Height = UIDesignOptions.BORDER_LINE_HEIGHT_PIXEL,
                Source = Icons.tool_default_ico.ToImageBitmapimage(),
                Stretch = Stretch.Uniform
            };

            Grid.SetColumn(toolIcon, 0);


            TextBlock toolTitle = new TextBlock
            {
                TextWrapping = TextWrapping.NoWrap,
                VerticalAlignment = VerticalAlignment.Center,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Text = this.Title
            };

            Grid.SetColumn(toolTitle, 1);


            // Each button gets its own GUID, so buttons built for the same tool in different calls
            // can still be told apart by their Tag.
            Button openRunButton = new Button()
            {
                Style = UIDesignOptions.ButtonToolOPEN,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.DefaultAction,
                    Identifier = Guid.NewGuid().ToString(),
                    Data = this
                }
            };

            openRunButton.Click += ToolEvents.OpenMouseClick;
            openRunButton.MouseLeave += ToolEvents.OpenMouseLeave;
            openRunButton.MouseEnter += ToolEvents.OpenMouseEnter;

            // The leave handler is invoked once directly, with null event args, so the button
            // starts in the state that handler sets before the mouse ever touches it.
            ToolEvents.OpenMouseLeave(openRunButton, null);

            Grid.SetColumn(openRunButton, 2);


            Button configButton = new Button()
            {
                Style = UIDesignOptions.ButtonToolCONFIG,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.DefaultAction,
                    Identifier = Guid.NewGuid().ToString(),
                    Data = this
                }
            };

            configButton.Click += ToolEvents.ConfigMouseClick;
            configButton.MouseLeave += ToolEvents.ConfigMouseLeave;
            configButton.MouseEnter += ToolEvents.ConfigMouseEnter;

            ToolEvents.ConfigMouseLeave(configButton, null);

            Grid.SetColumn(configButton, 3);


            Button infoButton = new Button()
            {
                Style = UIDesignOptions.ButtonToolINFO,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.DefaultAction,
                    Identifier = Guid.NewGuid().ToString(),
                    Data = this
                }
            };

            // Unlike the other three buttons, the info button has no hover handlers, so it gets no
            // initial leave call.
            infoButton.Click += ToolEvents.InfoMouseClick;

            Grid.SetColumn(infoButton, 4);


            Button favouriteButton = new Button()
            {
                Style = UIDesignOptions.ButtonToolFAVOURITE,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.DefaultAction,
                    Identifier = Guid.NewGuid().ToString(),
                    Data = this
                }
            };

            favouriteButton.Click += ToolEvents.FavouriteMouseClick;
            favouriteButton.MouseLeave += ToolEvents.FavouriteMouseLeave;
            favouriteButton.MouseEnter += ToolEvents.FavouriteMouseEnter;

            ToolEvents.FavouriteMouseLeave(favouriteButton, null);

            Grid.SetColumn(favouriteButton, 5);



            // The tab control starts collapsed and has no Data in its tag. It spans all six
            // columns of row 1.
            TabControl tabControl = new TabControl
            {
                Visibility = Visibility.Collapsed,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.None
                },

                Width = double.NaN,

                Foreground = UIDesignOptions.MainColorForeground,
                Background = UIDesignOptions.MainColorBackground,

                Height = double.NaN,

                IsTextSearchEnabled = true,

                HorizontalAlignment = HorizontalAlignment.Stretch,
                VerticalAlignment = VerticalAlignment.Stretch,

                BorderThickness = new Thickness(0)
            };

            // The tab items are tagged with Opened and Configurations, so a handler can find the
            // tab that matches a requested MCUIToolTab_e state.
            TabItem propertyGeneralTab = new TabItem()
            {
                Visibility = Visibility.Collapsed,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.None,
                    Data = MCUIToolTab_e.Opened
                },

                Width = double.NaN,
                Height = double.NaN
            };

            TabItem propertyAdvancedTab = new TabItem()
            {
                Visibility = Visibility.Collapsed,
                Tag = new MCUIControlTag()
                {
                    ActionType = EventActionType_e.None,
                    Data = MCUIToolTab_e.Configurations
                },

                Width = double.NaN,
                Height = double.NaN
            };

            tabControl.Items.Add(propertyGeneralTab);
            tabControl.Items.Add(propertyAdvancedTab);

            Grid.SetRow(tabControl, 1);
            Grid.SetColumnSpan(tabControl, 6);



            // Each column is set through the Grid.Column attached property, so the order of adding
            // children does not decide where they sit. When the tool is not Ready, columns 2 and 3
            // stay empty.
            main.Children.Add(toolIcon);
            main.Children.Add(toolTitle);

            // Only a Ready tool gets the open and config buttons, and only then does a left click
            // anywhere on the row run it.
            if (this.Status == ToolRunStatus_e.Ready)
            {
                main.Children.Add(openRunButton);

                border.MouseLeftButtonDown += ToolEvents.OpenMouseClick;

                main.Children.Add(configButton);
            }

            main.Children.Add(favouriteButton);

            main.Children.Add(infoButton);


            main.Children.Add(tabControl);

            // The nesting order is outer border, then separator border, then grid, and the outer
            // border is what is returned.
            button.Child = main;

            border.Child = button;

            return border;
        }

    }
}
