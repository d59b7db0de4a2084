/*
 * Static handlers for the buttons on each tool's pane: favourite, open, configuration and info.
 * Each handler reads the button's MCUIControlTag, whose data is usually the Tool object. Hover
 * handlers show the icon for the state a click would produce, and leave handlers restore the icon
 * for the current state. Click handlers send an MCExecutionRequest to the client's executer
 * controller. Most handlers cast the sender straight to Button, so a sender of another type throws
 * InvalidCastException.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.UserInterface.Models;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SybeTia.UserInterface.Events
{
    static class ToolEvents
    {
        /// <summary>
        /// The brushes are built once and shared by every tool button. "On" uses the hover icon and
        /// "Off" the normal one.
        /// </summary>
        static public ImageBrush favouriteOn = new ImageBrush(Icons.pane_tool_favourite_hover.ToImageBitmapimage()) { Stretch = Stretch.Uniform, };
        static public ImageBrush favouriteOff = new ImageBrush(Icons.pane_tool_favourite.ToImageBitmapimage()) { Stretch = Stretch.Uniform, };
        static public ImageBrush openOn = new ImageBrush(Icons.pane_tool_open_hover.ToImageBitmapimage()) { Stretch = Stretch.Uniform, };
        static public ImageBrush openOff = new ImageBrush(Icons.pane_tool_open.ToImageBitmapimage()) { Stretch = Stretch.Uniform, };
        static public ImageBrush configOn = new ImageBrush(Icons.pane_tool_config_hover.ToImageBitmapimage()) { Stretch = Stretch.Uniform, };
        static public ImageBrush configOff = new ImageBrush(Icons.pane_tool_config.ToImageBitmapimage()) { Stretch = Stretch.Uniform, };

        static public void FavouriteMouseEnter(object sender, EventArgs e)
        {
            FavouriteToggleVisual(sender, e);
        }
        /// <summary>
        /// Shows a preview of the toggle: a tool that is already a favourite shows the off icon
        /// while hovered.
        /// </summary>
        static void FavouriteToggleVisual(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
            {
                if (controlTag.Data is Tool MCtool)
                {
                    btn.Background = MCtool.IsFavourite ? favouriteOff : favouriteOn;
                }
            }
        }

        static public void OpenMouseEnter(object sender, EventArgs e)
        {
            OpenToggleVisual(sender, e);
        }
        /// <summary>
        /// A tool already on its Opened tab shows openOff on hover, the inverse of
        /// OpenUpdateVisual.
        /// </summary>
        static void OpenToggleVisual(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
            {
                if (controlTag.Data is Tool MCtool)
                {
                    btn.Background = MCtool.CurrentTabStatus == MCUIToolTab_e.Opened ? openOff : openOn;
                }
            }
        }
        /// <summary>
        /// Only Tool_Open tags whose data is a tool ID string request the tool change.
        /// </summary>
        static public async void OpenStartTool(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag tagapp && tagapp.ActionType == EventActionType_e.Tool_Open)
            {
                // Here the tag data is the tool's ID string, unlike the other handlers where it is
                // the Tool object. The action type tells the two payloads apart.
                if (tagapp.Data is string toolID)
                {
                    // Load asks the executer to load the tool identified only by its ID.
                    var rescontrol = MCContext.APPINSTANCE.CLIENT.ExecuterController.Request(new MCExecutionRequest()
                    {
                        ToolID = toolID,
                        Type = ExecutionRequestType_e.Load
                    });
                    await rescontrol;
                }
            }
        }

        static public void ConfigMouseEnter(object sender, EventArgs e)
        {
            ConfigToggleVisual(sender, e);
        }
        static void ConfigToggleVisual(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
            {
                if (controlTag.Data is Tool MCtool)
                {
                    btn.Background = MCtool.CurrentTabStatus == MCUIToolTab_e.Configurations ? configOff : configOn;
                }
            }
        }

        static public void FavouriteMouseLeave(object sender, EventArgs e)
        {
            FavouriteUpdateVisual(sender, e);
        }
        static public void ConfigMouseLeave(object sender, EventArgs e)
        {
            ConfigUpdateVisual(sender, e);
        }
        static public void OpenMouseLeave(object sender, EventArgs e)
        {
            OpenUpdateVisual(sender, e);
        }
        /// <summary>
        /// This mapping is the inverse of FavouriteToggleVisual. For a favourite tool, entering
        /// shows favouriteOff and leaving shows favouriteOn, so the resting icon matches the stored
        /// state.
        /// </summary>
        static void FavouriteUpdateVisual(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
            {
                if (controlTag.Data is Tool MCtool)
                {
                    btn.Background = MCtool.IsFavourite ? favouriteOn : favouriteOff;
                }
            }
        }
        static void ConfigUpdateVisual(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
            {
                if (controlTag.Data is Tool MCtool)
                {
                    // The icon is lit only while the tool's Configurations tab is current.
                    btn.Background = MCtool.CurrentTabStatus == MCUIToolTab_e.Configurations ? configOn : configOff;
                }
            }
        }
        static void OpenUpdateVisual(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
            {
                if (controlTag.Data is Tool MCtool)
                {
                    // The icon is lit only while the tool's Opened tab is current.
                    btn.Background = MCtool.CurrentTabStatus == MCUIToolTab_e.Opened ? openOn : openOff;
                }
            }
        }

        static public void FavouriteMouseClick(object sender, EventArgs e)
        {
            FavouriteToggleStatus(sender, e);
        }
        static void FavouriteToggleStatus(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
            {
                if (controlTag.Data is Tool MCtool)
                {
                    // The local section list is changed before the request so the UI reflects the
                    // new state at once. Adding when the tool is not a favourite keeps Favourite
                    // from appearing twice.
                    var sections = MCtool.AssociatedSections.ToList();
                    if (MCtool.IsFavourite)
                    {
                        sections.Remove(ToolsSections_e.Favourite);
                    }
                    else
                    {
                        sections.Add(ToolsSections_e.Favourite);
                    }
                    // The new array replaces the old one, so what IsFavourite returns next depends
                    // on how that property is computed.
                    MCtool.AssociatedSections = sections.ToArray();
                    var handlerro = MCContext.APPINSTANCE.CLIENT.ExecuterController.Request(new MCExecutionRequest()
                    {
                        ToolID = MCtool.ID,
                        Type = ExecutionRequestType_e.FavoriteToggle
                    });
                    // Wait blocks the click handler until the executer finishes the toggle. A
                    // faulted request surfaces here as an AggregateException.
                    handlerro.Wait();
                }
            }
        }

        static public async void OpenMouseClick(object sender, EventArgs e)
        {
            // This handler accepts any FrameworkElement, so it works for senders that are not
            // buttons.
            if (sender is FrameworkElement fe)
                if (fe.Tag is MCUIControlTag controlTag)
                {
                    if (controlTag.Data is Tool MCtool)
                    {
                        // Switches the tool to its Opened tab. The config button does the
                        // same with Configurations.
                        var result=await MCContext.APPINSTANCE.CLIENT.ExecuterController.Request(new MCExecutionRequest()
                        {
                            ToolID = MCtool.ID,
                            Type = ExecutionRequestType_e.ChangeTab,
                            Data = MCUIToolTab_e.Opened,
                        });
                    }
                }
        }
        static public async void ConfigMouseClick(object sender, EventArgs e)
        {
            // The direct cast throws for senders that are not buttons.
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
            {
                if (controlTag.Data is Tool MCtool)
                {
                    await MCContext.APPINSTANCE.CLIENT.ExecuterController.Request(new MCExecutionRequest()
                    {
                        ToolID = MCtool.ID,
                        Type = ExecutionRequestType_e.ChangeTab,
                        Data = MCUIToolTab_e.Configurations,
                    });
                }
            }
        }
        static public async void InfoMouseClick(object sender, EventArgs e)
        {
            Button btn = (Button)sender;
            if (btn.Tag is MCUIControlTag controlTag)
                if (controlTag.Data is Tool MCtool)
                {
                    // Clicking the main help button first brings up the help view. The help
                    // controller then navigates to the tool's page: for ID "abc" the link is
                    // "automations/module/abc".
                    UIStaticFunctions.MainInstance.btnHelp.RaiseEvent(new System.Windows.RoutedEventArgs(Button.ClickEvent));
                    await MCContext.APPINSTANCE.USERINTERFACE.CONTROLLERS_MANAGER.HelpController.NavigationChangeRequest(new MCUINavigationChangeRequest()
                    {
                        RelativeLink = $"automations/module/{MCtool.ID}"
                    });
                }
        }
    }
}
