/*
 * Sends update requests to the section controllers and runs startup of the main window's section
 * tabs. OnConnect hides the navigation and shows a loading animation. Unless the device is
 * offline, obsolete or blocked, it starts Initialize, which builds the tab buttons and sets
 * IsInitLoaded, and starts Load on each controller. finnalizeLoading then polls those load tasks
 * in the background until enough have succeeded, shows the navigation again and clicks the default
 * section's button. The UpdateRequest overloads send an action to one section's controller or to
 * every controller in turn, while the click and search handlers share the static button,
 * search-text and controller maps.
 */
using Microsoft.Web.WebView2.WinForms;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.CLib.Models;
using SybeTia.UserInterface;
using SybeTia.UserInterface.Controllers;
using SybeTia.UserInterface.Events;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;
using Color = System.Drawing.Color;
using FlowDirection = System.Windows.FlowDirection;
using Image = System.Windows.Controls.Image;
using TextBox = System.Windows.Controls.TextBox;


namespace SybeTia.UserInterface
{
    public static class UIRoute
    {
        /// <summary>
        /// Holds the Load tasks started by the latest OnConnect. finnalizeLoading counts the ones
        /// that finished with true, and OnConnect replaces the list on each connect.
        /// </summary>
        public static List<Task<bool>> loadedControllers = new List<Task<bool>>();
        /// <summary>
        /// Sections credited as loaded whatever their Load returns. finnalizeLoading adds the count
        /// of this list to the successful loads before comparing with CONTROLLERS.Count().
        /// </summary>
        internal static readonly List<Sections_e> SKIPABLELOADING_CONTROLLERS = [
            Sections_e.Help,
            Sections_e.Solution,
            Sections_e.Post,
            Sections_e.SolidCAMBOT
            ];
        /// <summary>
        /// Every method here dereferences this window, so it must be assigned before OnConnect or
        /// any handler runs.
        /// </summary>
        public static WpfInterface MainInstance { get; set; }
        /// <summary>
        /// Set by LoadBrowserDependencies after the loader folder has been chosen or the
        /// architecture was logged as unsupported. A later call then returns at once.
        /// </summary>
        public static bool isBrowserDependenciesLoaded = false;
        /// <summary>
        /// One controller per section, created when the type is first used. Values are stored as
        /// object and cast at use: an entry that does not implement IMCUIControllerBase is skipped
        /// by dispatch and never loaded, and with 12 entries the load target in finnalizeLoading is
        /// 12.
        /// </summary>
        internal static readonly Dictionary<Sections_e, object> CONTROLLERS = new Dictionary<Sections_e, object>()
        {
            { Sections_e.Notification, new NotificationController() },
            { Sections_e.Tool, new ToolController() },
            { Sections_e.License, new LicenseController() },
            { Sections_e.Solution, new SolutionController() },
            { Sections_e.Support, new SupportController() },
            { Sections_e.Blog, new BlogController() },
            { Sections_e.Training, new TrainingController() },
            { Sections_e.Webinar, new WebinarController() },
            { Sections_e.Settings, new SettingController() },
            { Sections_e.Help, new HelpController() },
            { Sections_e.Post, new PostContoller() },
            { Sections_e.SolidCAMBOT, new SolidCAMBotController() },
        };
        /// <summary>
        /// Section buttons grouped by the ParentIdentifier of their tag, which is the identifier of
        /// the owning TabControl's tag. LoadInitialSections fills it and OnSectionClick reads one
        /// group per click.
        /// </summary>
        public static Dictionary<string, List<Button>> _AllSectionsButtons = new Dictionary<string, List<Button>>();
        /// <summary>
        /// Last search text per section. OnConnect seeds an empty string with TryAdd, so text saved
        /// before a reconnect is kept, and OnSectionChanged puts it back into the search box.
        /// </summary>
        public static Dictionary<Sections_e, string> SearchStrings = new Dictionary<Sections_e, string>();

        /// <summary>
        /// Sends the request to the controller of TargetSection and ignores sections with no
        /// controller. For Search, the text is remembered only when Data is a string; other search
        /// data is still forwarded but not stored.
        /// </summary>
        public static async Task UpdateRequest(MCUISectionsRequest updateRequest)
        {
            if (CONTROLLERS.ContainsKey(updateRequest.TargetSection))
            {
                if (updateRequest.Action == UpdateRequestAction_e.Search)
                {
                    string searchStr = updateRequest.Data as string;
                    if (searchStr != null)
                    {
                        SearchStrings[updateRequest.TargetSection] = searchStr;
                    }
                }
                await UpdateRequest(updateRequest, CONTROLLERS[updateRequest.TargetSection]);
            }
        }

        /// <summary>
        /// Broadcasts the request to every controller in dictionary order, awaiting each before the
        /// next. A slow controller therefore delays the rest, and an exception stops the remaining
        /// ones.
        /// </summary>
        public static async Task UpdateRequest(MCUIControllerRequestBase updateRequest)
        {
            foreach (KeyValuePair<Sections_e, object> pair in CONTROLLERS)
            {
                object controller = pair.Value;
                await UpdateRequest(updateRequest, controller);
            }
        }

        /// <summary>
        /// Chooses the controller call from Action. AddContent, RemoveContent, Search and Request
        /// do nothing when Data is null, Refresh ignores Data, and any other action or a controller
        /// without the interface is a no-op.
        /// </summary>
        public static async Task UpdateRequest(MCUIControllerRequestBase updateRequest, object controller)
        {
            if (controller is IMCUIControllerBase UIController)
            {
                if (updateRequest.Action == UpdateRequestAction_e.AddContent)
                {
                    var content = updateRequest.Data;
                    if (content != null)
                    {
                        await UIController.AddContent(content);
                    }
                }
                else if (updateRequest.Action == UpdateRequestAction_e.RemoveContent)
                {
                    var content = updateRequest.Data;
                    if (content != null)
                    {
                        await UIController.RemoveContent(content);
                    }
                }
                else if (updateRequest.Action == UpdateRequestAction_e.Search)
                {
                    object data = updateRequest.Data;
                    if (data != null)
                    {
                        await UIController.ApplySearchFilter(data);
                    }
                }
                else if (updateRequest.Action == UpdateRequestAction_e.Refresh)
                {
                    // Refresh reloads the whole controller through the same Load used at startup.
                    await UIController.Load();
                }
                else if (updateRequest.Action == UpdateRequestAction_e.Request)
                {
                    if (updateRequest.Data != null)
                    {
                        await UIController.Request(updateRequest.Data);
                    }
                }
            }
        }

        public static async Task OnConnect()
        {
            // A fresh list keeps tasks from an earlier connect out of this connect's count.
            loadedControllers = new List<Task<bool>>();
            // The tabs and search bar stay hidden until finnalizeLoading makes them visible after
            // a successful load.
            MainInstance.BOTTOM_MAINTAB.Visibility = Visibility.Collapsed;
            MainInstance.TOP_MAINTAB.Visibility = Visibility.Collapsed;
            MainInstance.TOP_SEARCHBAR.Visibility = Visibility.Collapsed;
            ImgGifPageEvents.Start();
            // For Offline, Obsolete and Blocked only a message is set, nothing is loaded, and the
            // navigation stays hidden.
            switch (CGenerals.CurrentDevice.Status)
            {
                case DeviceStatus_e.Offline:
                    ImgGifPageEvents.SetDescription(LocalesManager.CurrentLocale.GENERAL.ON_CONNECTION_OFFLINE_MESSAGE);
                    break;
                case DeviceStatus_e.Obsolete:
                    ImgGifPageEvents.SetDescription(LocalesManager.CurrentLocale.GENERAL.ON_CURRENT_INSTALLED_VERSION_IS_OBSOLETE_MESSAGE);
                    break;
                case DeviceStatus_e.Blocked:
                    ImgGifPageEvents.SetDescription(LocalesManager.CurrentLocale.GENERAL.ON_DEVICE_IS_BLOCKED_MESSAGE);
                    break;
                default:
                    ImgGifPageEvents.SetDescription(LocalesManager.CurrentLocale.GENERAL.LOADING_MESSAGE);
                    // Initialize is async void, so it returns at its first await. The controllers
                    // below may start loading before the buttons are built and before IsInitLoaded
                    // is set.
                    Initialize();
                    foreach (KeyValuePair<Sections_e, object> pair in CONTROLLERS)
                    {
                        IMCUIControllerBase cntrl = pair.Value as IMCUIControllerBase;
                        if (cntrl != null)
                        {
                            SearchStrings.TryAdd(pair.Key, string.Empty);
                            // Load is started here and its task stored without awaiting, so all
                            // controllers load at the same time.
                            loadedControllers.Add(cntrl.Load());
                        }
                    }
                    // Not awaited. Polling goes on in the background after OnConnect has returned.
                    finnalizeLoading();
                    break;
            }
            // Because the calls above are not awaited, the animation stops as soon as loading has
            // been started, not when it ends.
            ImgGifPageEvents.Stop();
        }
        /// <summary>
        /// Checks up to 10 times, WaitSeconds apart: with the default of 5 that is up to 50
        /// seconds. Success returns from inside the loop. Running out of attempts shows the failure
        /// message, whether the threshold was never reached, IsInitLoaded stayed false, no button
        /// matched the default identifier, or every attempt threw.
        /// </summary>
        private static async void finnalizeLoading(int WaitSeconds = 5)
        {
            int attempts = 10;
            while(attempts > 0)
            {
                // The delay comes before the check, so the first check happens only after
                // WaitSeconds.
                await Task.Delay(TimeSpan.FromSeconds(WaitSeconds));
                attempts--;
                // Reading Result is non-blocking here because RanToCompletion is checked first. A
                // controller counts only if its Load finished and returned true. The skippable
                // sections are added as if they had loaded, so with 12 controllers and 4
                // skippable, 8 successful loads are enough.
                if(loadedControllers
                    .Where(task => task.Status == TaskStatus.RanToCompletion && task.Result)
                    .Count() + SKIPABLELOADING_CONTROLLERS.Count()
                    >= CONTROLLERS.Count())
                {
                    // Once the threshold is met, an attempt still only counts if
                    // LoadInitialSections returned true. Otherwise the loop moves on to the next
                    // attempt.
                    if (MainInstance.IsInitLoaded)
                    {
                        try
                        {
                            MainInstance.BOTTOM_MAINTAB.Visibility = Visibility.Visible;
                            MainInstance.TOP_MAINTAB.Visibility = Visibility.Visible;
                            MainInstance.TOP_SEARCHBAR.Visibility = Visibility.Visible;
                            // Looks for the first button whose tag identifier is the default tab's
                            // identifier. LoadMainTabSections stores that identifier, and the
                            // matching buttons in both bars share it, so the first one found is
                            // used.
                            foreach (var pair in _AllSectionsButtons.ToArray())
                            {
                                foreach (var btn in pair.Value)
                                {
                                    if (btn.Tag is MCUIControlTag tag)
                                    {
                                        if (tag.Identifier == CGenerals.DefaultSectionIdentifier.Value)
                                        {
                                            // Invoking the click handler selects the default tab
                                            // and highlights its button. The return then ends
                                            // polling for good.
                                            OnSectionClick(btn, null);
                                            MainInstance.IsCompleteLoaded = true;
                                            MainInstance.OnResize();
                                            MainInstance.UpdateLayout();
                                            return;
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // The error goes out as a Tracing request, and the loop continues with
                            // the next attempt.
                            await MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest
                            {
                                Type = MCClientRequestType_e.Tracing,
                                Body = new Log
                                {
                                    Name = "MCUI-FINALLOAD",
                                    Category = LogCategory_e.Error,
                                    Value = ex.Message
                                }
                            });
                        }
                    }
                }
            }
            // Reached only when all 10 attempts ended without the early return.
            ImgGifPageEvents.SetDescription(LocalesManager.CurrentLocale.GENERAL.ON_LOAD_FAILED_MESSAGE);
        }
        /// <summary>
        /// Acts only when the newly selected tab item's tag carries a Sections_e that has an entry
        /// in SearchStrings. It puts that section's saved text back into the search box and
        /// broadcasts it as a Search request.
        /// </summary>
        public static async Task OnSectionChanged(object sender, SelectionChangedEventArgs e)
        {
            TabControl tabControl = sender as TabControl;
            if (tabControl != null)
            {
                TabItem tabItem = tabControl.SelectedItem as TabItem;
                if (tabItem != null)
                {
                    MCUIControlTag tag = tabItem.Tag as MCUIControlTag;
                    if (tag != null)
                    {
                        if (tag.Data is Sections_e section && SearchStrings.ContainsKey(section))
                        {
                            // The search box's click and mouse-leave handlers are invoked with
                            // null event args around the text assignment.
                            MainInstance.tbSearch_Click(MainInstance.tbSearch, null);
                            MainInstance.tbSearch.Text = SearchStrings[section];
                            MainInstance.tbSearch_MouseLeave(MainInstance.tbSearch, null);
                            // Goes to every controller, not just the selected section. An empty
                            // saved string is not null, so it is still dispatched.
                            await UpdateRequest(new MCUIControllerRequestBase()
                            {
                                Action = UpdateRequestAction_e.Search,
                                Data = SearchStrings[section]
                            });
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Tags the accessible tab items and the buttons that point to them, removes every other
        /// button from the given panels, and returns the buttons it kept. It contains no await, so
        /// it runs synchronously.
        /// </summary>
        private static async Task<List<Button>> LoadMainTabSections(TabControl tabContent, StackPanel[] Sections)
        {
            List<Button> MCTabs = new List<Button>();
            MCUIControlTag mainTabcontentTag = new MCUIControlTag();
            tabContent.Tag = mainTabcontentTag;
            Dictionary<string, string> idetifierTabsName = new Dictionary<string, string>();
            // An empty access map leaves every tab untagged, hides the search bar and clears both
            // panels. The returned list is then empty, so LoadInitialSections returns false.
            bool noSectionAccess = CGenerals.CurrentDevice.SectionsAccess.Count == 0;
            if (!noSectionAccess)
            {
                foreach (TabItem tabitem in tabContent.Items)
                {
                    // Strips every "tab" from the item name, for example "tabTool" becomes "Tool",
                    // to match an enum member name.
                    string tabName = tabitem.Name.Replace("tab", "");

                    // A name with no matching member falls back to the name of
                    // default(Sections_e), so such a tab is treated as the zero-valued section.
                    Sections_e sect = (Sections_e)Enum.Parse(typeof(Sections_e), Enum.GetNames(typeof(Sections_e)).Where(secname => secname == tabName).FirstOrDefault(Enum.GetName(default(Sections_e)) ?? ""));
                    // A tab gets a tag only when the access map has an entry for it set to true.
                    // Untagged tabs also lose their buttons further down.
                    if (CGenerals.CurrentDevice.SectionsAccess.TryGetValue(sect, out bool secAccess) && secAccess)
                    {
                        MCUIControlTag tabitemtag = new MCUIControlTag()
                        {
                            ParentIdentifier = mainTabcontentTag.Identifier,
                            ActionType = EventActionType_e.ShowContent,
                            Data = sect
                        };
                        // Keeps the default section's key but replaces its value with this tab's
                        // new identifier, which finnalizeLoading later looks for on the buttons.
                        if (sect == CGenerals.DefaultSectionIdentifier.Key)
                        {
                            CGenerals.DefaultSectionIdentifier = new KeyValuePair<Sections_e, string>(sect, tabitemtag.Identifier);
                        }
                        tabitem.Tag = tabitemtag;
                        // Add throws on a duplicate name. Two items mapping to the same section
                        // name would raise an exception, which LoadInitialSections catches and
                        // logs.
                        idetifierTabsName.Add(tabName, tabitemtag.Identifier);
                    }
                }
            }
            else
            {
                MainInstance.TOP_SEARCHBAR.Visibility = Visibility.Collapsed;
            }
            foreach (StackPanel sections in Sections)
            {
                if (noSectionAccess)
                {
                    sections.Children.Clear();
                }
                else
                {
                    // ToList takes a snapshot, so buttons can be removed from Children inside the
                    // loop.
                    foreach (Button btn in sections.Children.OfType<Button>().ToList())
                    {
                        // "btnTool" becomes "Tool", the same key form used for tab names above.
                        string btnKey = ((string)btn.Name.Clone()).Replace("btn", "");
                        if (idetifierTabsName.ContainsKey(btnKey))
                        {
                            // The button shares the tab item's identifier and refers to the
                            // TabControl. OnSectionClick uses both to find and select the tab.
                            btn.Tag = new MCUIControlTag()
                            {
                                ParentIdentifier = mainTabcontentTag.Identifier,
                                Identifier = idetifierTabsName[btnKey],
                                ActionType = EventActionType_e.SelectTab,
                                Data = tabContent
                            };
                            btn.Background = new SolidColorBrush(System.Windows.Media.Colors.HotPink);
                            btn.BorderBrush = new SolidColorBrush(System.Windows.Media.Colors.White);
                            btn.Visibility = Visibility.Visible;
                            MCTabs.Add(btn);
                        }
                        else
                        {
                            // A button with no accessible tab of the same name is taken out of its
                            // panel.
                            sections.Children.Remove(btn);
                        }
                    }
                }
            }
            return MCTabs;
        }

        /// <summary>
        /// Returns true only when at least one section button was tagged. An exception is logged as
        /// a Tracing request and gives false.
        /// </summary>
        public static async Task<bool> LoadInitialSections()
        {
            try
            {
                List<Button> Buttons = await LoadMainTabSections(MainInstance.TabContent, [
                    MainInstance.BOTTOM_MAINTAB,
                    MainInstance.TOP_MAINTAB
                    ]);
                // The search box font is built from the hint element's font family and size.
                MainInstance.tbSearch.Font = new System.Drawing.Font(MainInstance.tbSearchhint.FontFamily.Source, (float)MainInstance.tbSearchhint.FontSize);
                MainInstance.tbSearch.Text = LocalesManager.CurrentLocale.GENERAL.SEARCHBAR_HINT;
                // The extend button and the extended items panel share the same enter and leave
                // handlers.
                MainInstance.btnExtend.MouseEnter += SectionButtonEvents.OnExtendedButtonMouseEnter;
                MainInstance.btnExtend.MouseLeave += SectionButtonEvents.OnExtendedButtonMouseLeave;
                MainInstance.EXTENDED_TAB_ITEMS.MouseEnter += SectionButtonEvents.OnExtendedButtonMouseEnter;
                MainInstance.EXTENDED_TAB_ITEMS.MouseLeave += SectionButtonEvents.OnExtendedButtonMouseLeave;
                foreach (Button btn in Buttons)
                {
                    if (btn.Tag is MCUIControlTag tag)
                    {
                        SectionButtonEvents.UpdateMCDesignStyle(btn);
                        btn.Click += OnSectionClick;
                        // Creates the group for this parent identifier the first time one of its
                        // buttons is seen.
                        if (!_AllSectionsButtons.ContainsKey(tag.ParentIdentifier))
                        {
                            _AllSectionsButtons[tag.ParentIdentifier] = new List<Button>();
                        }
                        _AllSectionsButtons[tag.ParentIdentifier].Add(btn);
                    }
                }
                MainInstance.tbSearch.MouseLeave += MainInstance.tbSearch_MouseLeave;
                MainInstance.tbSearch.Click += MainInstance.tbSearch_Click;
                MainInstance.tbSearch.TextChanged += MainInstance.tbSearch_Change;
                // This result becomes MainInstance.IsInitLoaded through Initialize.
                return Buttons.Count > 0;
            }
            catch (Exception ex)
            {
                await MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest
                {
                    Type = MCClientRequestType_e.Tracing,
                    Body = new Log
                    {
                        Name = "MCUI-LOADINITIALSEC",
                        Category = LogCategory_e.Error,
                        Value = ex.ToString()
                    }
                });
                return false;
            }
        }

        /// <summary>
        /// Loads styles, builds the section buttons and records whether any exist, then sets the
        /// browser loader path, in that order. Being async void, callers cannot await it.
        /// </summary>
        public static async void Initialize()
        {
            UIDesignOptions.LoadStyles();
            MainInstance.IsInitLoaded = await LoadInitialSections();
            await LoadBrowserDependencies();
        }

        /// <summary>
        /// Picks the native WebView2 loader folder for the process architecture under
        /// AppDirLocation; for X64 that is runtimes\win-x64\native. An unsupported architecture is
        /// only logged, yet the flag is still set so it is not retried; after an exception the flag
        /// stays false and the next call tries again.
        /// </summary>
        public static async Task LoadBrowserDependencies()
        {
            if (isBrowserDependenciesLoaded)
            {
                return;
            }
            try
            {
                string runtimesDir = Path.Combine(CGenerals.AppDirLocation, "runtimes");
                switch (RuntimeInformation.ProcessArchitecture)
                {
                    case Architecture.X86:
                        Microsoft.Web.WebView2.Core.CoreWebView2Environment.SetLoaderDllFolderPath(Path.Combine(runtimesDir, "win-x86", "native"));
                        break;
                    case Architecture.X64:
                        Microsoft.Web.WebView2.Core.CoreWebView2Environment.SetLoaderDllFolderPath(Path.Combine(runtimesDir, "win-x64", "native"));
                        break;
                    case Architecture.Arm64:
                        Microsoft.Web.WebView2.Core.CoreWebView2Environment.SetLoaderDllFolderPath(Path.Combine(runtimesDir, "win-arm64", "native"));
                        break;
                    default:
                        await MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest
                        {
                            Type = MCClientRequestType_e.Tracing,
                            Body = new Log
                            {
                                Name = "MCUI-WEBVIEW2-UNSUPPORTED-LOAD",
                                Category = LogCategory_e.Error,
                                Value = $"Unsupported Process Architecture: {RuntimeInformation.ProcessArchitecture}"
                            }
                        });
                        break;
                }
                isBrowserDependenciesLoaded = true;
            }
            catch (Exception ex)
            {
                await MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest
                {
                    Type = MCClientRequestType_e.Tracing,
                    Body = new Log
                    {
                        Name = "MCUI-WEBVIEW2-EXCEPTION-LOAD",
                        Category = LogCategory_e.Error,
                        Value = ex.ToString()
                    }
                });
            }
        }

        public static void OnToolSectionsClick(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Handles a section button click according to the action type in its tag, then updates the
        /// selection look of the buttons in the same group.
        /// </summary>
        public static void OnSectionClick(object sender, EventArgs e)
        {
            try
            {
                Button button = sender as Button;
                if (button != null)
                {
                    if (button.Tag is MCUIControlTag buttonTag)
                    {
                        if (buttonTag.ActionType == EventActionType_e.SelectTab)
                        {
                            // SelectTab selects the tab item whose tag identifier equals the
                            // button's.
                            TabControl tabControl = buttonTag.Data as TabControl;
                            if (tabControl != null)
                            {
                                foreach (TabItem tabItem in tabControl.Items)
                                {
                                    MCUIControlTag tabitemTag = tabItem.Tag as MCUIControlTag;
                                    if (tabitemTag != null && tabitemTag.Identifier == buttonTag.Identifier)
                                    {
                                        tabControl.SelectedItem = tabItem;
                                    }
                                }
                            }
                        }
                        else if (buttonTag.ActionType == EventActionType_e.ToogleTab)
                        {
                            // ToogleTab selects the matching tab and then stores the identifier of
                            // another tagged tab in the button's tag. With tabs A and B and a
                            // button pointing to A, the click selects A and the button then points
                            // to B, so clicks alternate. With more tabs, the last non-matching one
                            // seen is kept.
                            TabControl tabControl = buttonTag.Data as TabControl;
                            if (tabControl != null)
                            {
                                string unselectedTabId = string.Empty;
                                foreach (TabItem tabItem in tabControl.Items)
                                {
                                    MCUIControlTag tabitemTag = tabItem.Tag as MCUIControlTag;
                                    if (tabitemTag != null)
                                    {
                                        if (tabitemTag.Identifier == buttonTag.Identifier)
                                        {
                                            tabControl.SelectedItem = tabItem;
                                        }
                                        else
                                        {
                                            unselectedTabId = tabitemTag.Identifier;
                                        }
                                    }
                                }
                                buttonTag.Identifier = unselectedTabId;
                            }
                        }
                        else if (buttonTag.ActionType == EventActionType_e.ToolSectionFilter)
                        {
                            // ToolSectionFilter passes the tool section to the Tool controller's
                            // FilterTools, provided that controller is a ToolController.
                            if (buttonTag.Data is ToolsSections_e section)
                            {
                                if (CONTROLLERS.TryGetValue(Sections_e.Tool, out var tollcontroller))
                                {
                                    if (tollcontroller is ToolController sectionController)
                                    {
                                        sectionController.FilterTools(section);
                                    }
                                }
                            }
                        }
                        // The group is looked up by the clicked button's ParentIdentifier. A
                        // missing key throws, and the catch below logs it.
                        foreach (var btn in _AllSectionsButtons[buttonTag.ParentIdentifier])
                        {
                            // In toggle mode the clicked button, not btn, is switched between
                            // selected and unselected, the support title text is changed to match,
                            // and its new-issue icon is updated.
                            if (buttonTag.ActionType == EventActionType_e.ToogleTab)
                            {
                                if (SectionButtonEvents.IsSelected(button))
                                {
                                    MainInstance.tbSupportNewIssueToogleTitle.Text = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.NEW_ISSUE_TOGGLE_TITLE;
                                    SectionButtonEvents.Unselect(button);
                                }
                                else
                                {
                                    MainInstance.tbSupportNewIssueToogleTitle.Text = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.NEW_ISSUE_TOGGLE_BACK_TITLE;
                                    SectionButtonEvents.Select(button);
                                }
                                IssueEvents.UpdateNewIssueIco(button);
                            }
                            else
                            {
                                // Other modes match by Name: the clicked button is selected and
                                // every other button in its group is unselected.
                                if (btn.Name == button.Name)
                                {
                                    SectionButtonEvents.Select(btn);
                                }
                                else
                                {
                                    SectionButtonEvents.Unselect(btn);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The handler returns void, so Wait blocks until the tracing request completes.
                // The log name is the same one LoadInitialSections uses.
                MainInstance.BRIDGE.CLIENT.Request(new MCClientRequest
                {
                    Type = MCClientRequestType_e.Tracing,
                    Body = new Log
                    {
                        Name = "MCUI-LOADINITIALSEC",
                        Category = LogCategory_e.Error,
                        Value = ex.ToString()
                    }
                }).Wait();
            }
        }

        /// <summary>
        /// On each web resource request this handler makes sure the session context holds a
        /// "Bearer" entry. The entry is read through RegManager from ClientSession the first time,
        /// or set to an empty string if that gives null, and stays cached after that. It then runs
        /// a script that copies the token into the page's localStorage.
        /// </summary>
        public static void CoreWebView2_WebResourceRequested(object sender, Microsoft.Web.WebView2.Core.CoreWebView2WebResourceRequestedEventArgs e)
        {
            if (!CGenerals.CurrentDevice.SessionContext.ContainsKey("Bearer"))
            {
                CGenerals.CurrentDevice.SessionContext.Add("Bearer", RegManager.GetPropValue<string>(MCRegKey_e.ClientSession) ?? "");
            }
            if (sender is Microsoft.Web.WebView2.Core.CoreWebView2 core2)
            {
                string token = CGenerals.CurrentDevice.SessionContext["Bearer"];
                // JsonConvert.ToString turns the token into a quoted and escaped JavaScript string
                // literal, so abc becomes "abc". The script task is not awaited.
                core2.ExecuteScriptAsync($@"localStorage.setItem('authToken',{JsonConvert.ToString(token)});");
            }
            else if (sender is Microsoft.Web.WebView2.WinForms.WebView2 winforms2)
            {
                string token = CGenerals.CurrentDevice.SessionContext["Bearer"];
                winforms2.ExecuteScriptAsync($@"localStorage.setItem('authToken',{JsonConvert.ToString(token)});");
            }
        }
    }
}
