/*
 * Hosts the section-based user interface as a WPF control and ties each tab and section button to
 * a section controller from the controllers manager. The control is built in stages. UI_Loaded
 * builds the section-to-tab map and sets IsInitLoaded. Connect then runs IntializeViews, which
 * gives controllers their tabs and wires buttons and search; buttons need the tab map to be filled
 * first. OnFinishLoading waits for IsInitLoaded, then either shows a device status message or
 * reveals the tabs and opens a section, and sets IsCompleteLoaded, which gates resizing and
 * search. Device access changes re-run section visibility, and document-type changes are debounced
 * into a tool filter.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CCLib.Storage;
using SybeTia.CLib.Const;
using SybeTia.CLib.Helpers;
using SybeTia.CLib.Models;
using SybeTia.UserInterface.Events;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SolidWorks.Interop.swconst;
using System.Windows.Interop;

namespace SybeTia.UserInterface
{
    [Guid("B654E634-1D1E-4F0B-AFCC-80BA8BF67B61")]
    [ComVisible(true)]
    public partial class WpfInterface : UserControl, IMCUserInterface
    {
        /// <summary>
        /// Created on first read of the explicit Dispatcher property, wrapping this control's own
        /// WPF dispatcher.
        /// </summary>
        private IMCDispatcher? _dispatcher;
        /// <summary>
        /// Replaced on each document-type change, so a newer change cancels the delay of the one
        /// still pending.
        /// </summary>
        private CancellationTokenSource? _docTypeChangeCts;
        /// <summary>
        /// After the delay, this latest value is applied, not the value the delayed call itself
        /// received.
        /// </summary>
        private swDocumentTypes_e? _lastReceivedDocType = null;
        private readonly TimeSpan _docTypeChangeDebounceDelay = TimeSpan.FromMilliseconds(100);
        /// <summary>
        /// Set true only when every step of UI_Loaded finishes without throwing; OnFinishLoading
        /// polls it.
        /// </summary>
        public bool IsInitLoaded { get; set; }
        /// <summary>
        /// Set only on the accessible path of OnFinishLoading. Until then resize keeps all buttons
        /// in the bottom bar and the search toggle and hint clearing do nothing.
        /// </summary>
        public bool IsCompleteLoaded { get; set; }
        /// <summary>
        /// Section last opened through a button. OnFinishLoading opens a default section while this
        /// is Undefined, and search uses it to resolve the shared browser tab.
        /// </summary>
        private Sections_e CurrentOpenedTab { get; set; }

        IMCDispatcher IMCUserInterface.Dispatcher
        {
            get
            {
                if (_dispatcher == null)
                {
                    var wpfDispatcher = base.Dispatcher; // WPF Dispatcher
                    _dispatcher = new WpfDispatcherWrapper(wpfDispatcher);
                }
                return _dispatcher;
            }
        }

        public IMCUI_ControllersManager CONTROLLERS_MANAGER => _uiControllers;
        private UIControlllers _uiControllers { get; set; }
        /// <summary>
        /// A section maps to one TabItem, but every web-controller section can map to the same
        /// shared browser tab.
        /// </summary>
        private Dictionary<Sections_e, TabItem> _sectionsTabControls = new Dictionary<Sections_e, TabItem>();
        /// <summary>
        /// Only buttons that were wired to a tab are stored here; this map drives deselection and
        /// the default-section click.
        /// </summary>
        private Dictionary<Sections_e, Button> _sectionsButtons = new Dictionary<Sections_e, Button>();
        /// <summary>
        /// True while the search box shows the hint text rather than a user query.
        /// </summary>
        public bool SearchHintEnabled { get; private set; } = true;
        /// <summary>
        /// When false, OnSolidWorksDocTypeChanged ignores document-type changes entirely.
        /// </summary>
        public bool SOLIDWORKS_EVENTS_STATUS_ENABLED { get; set; } = true;
        private HashSet<Sections_e> _loadedControllers = new();

        public WpfInterface()
        {
            InitializeComponent();
            _uiControllers = new UIControlllers();

            SizeChanged += UserInterface_SizeChanged;
            // Any device status change re-runs section visibility, so buttons follow the current
            // access rights.
            StorageManager.Instance.AUTH.CurrentDevice.OnStatusChanged += OnAuthStatusUpdate;
        }    
        /// <summary>
        /// The interface shown as the content of the host window's content control (stand-alone app).
        /// </summary>
        public WpfInterface(ContentControl host) : this()
        {
            // Places the control as the content of the given host, for use outside the add-in.
            host.Content = this;
        }
        private void UserInterface_SizeChanged(object sender, SizeChangedEventArgs e) => OnResize_Event(sender,e);      
        /// <summary>
        /// The status event may arrive off the UI thread, so visibility is recomputed through the
        /// dispatcher.
        /// </summary>
        private async Task OnAuthStatusUpdate(DeviceStatus_e newStatus)
        {
            await Dispatcher.InvokeAsync(() =>
            {
                UpdateSectionVisibility(); // This will recompute visibility for all current sections
            });
        }
        /// <summary>
        /// Debounces changes. Each call cancels the previous delay, and only a call whose delay
        /// runs out uncancelled applies the filter. Example: Part at 0 ms and Assembly at 40 ms
        /// cancel the first delay, and the filter runs once, around 140 ms, with Assembly.
        /// </summary>
        public async Task OnSolidWorksDocTypeChanged(swDocumentTypes_e? swNewDocType = null)
        {
            if (SOLIDWORKS_EVENTS_STATUS_ENABLED)
            {
                // The type falls back to swDocNONE when neither the argument nor the app instance
                // supplies one.
                var newType = swDocumentTypes_e.swDocNONE;

                if (swNewDocType.HasValue)
                {
                    newType = swNewDocType.Value;

                }
                else if (MCContext.APPINSTANCE?.SWOpenedDocType != null)
                {
                    newType = MCContext.APPINSTANCE.SWOpenedDocType;
                }
                _lastReceivedDocType = newType;

                // The old source is cancelled before it is disposed, so its pending delay throws
                // and ends quietly.
                _docTypeChangeCts?.Cancel();
                _docTypeChangeCts?.Dispose();
                _docTypeChangeCts = new CancellationTokenSource();
                var token = _docTypeChangeCts.Token;

                // The cancelled call lands in the empty catch, and only the last call goes on to
                // ApplyFilter.
                try
                {
                    await Task.Delay(_docTypeChangeDebounceDelay, token);

                    if (_lastReceivedDocType.HasValue)
                        await CONTROLLERS_MANAGER.ToolController.ApplyFilter(_lastReceivedDocType.Value);
                }
                catch (TaskCanceledException) { }
            }
        }

        /// <summary>
        /// Polls IsInitLoaded every 50 ms, up to 100 times (about 5 s). On timeout it logs and goes
        /// on anyway, so the device status is still handled.
        /// </summary>
        public async Task OnFinishLoading()
        {
            int waitCount = 0;
            const int maxWait = 100; // Max 5 seconds
            while (!IsInitLoaded && waitCount < maxWait)
            {
                await Task.Delay(50);
                waitCount++;
            }

            if (!IsInitLoaded)
            {
                // UI_Loaded didn't complete - log for debugging
                await (MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new Log()
                {
                    Name = "FINISHLOADING-ERROR",
                    Value = "UI initialization timeout - UI_Loaded did not complete",
                    Category = LogCategory_e.Error,
                }));
                // Continue anyway to handle device status
            }

            await Dispatcher.InvokeAsync(async () =>
            {
                try
                {
                    var deviceStatus = StorageManager.Instance.AUTH.CurrentDevice.Status;
                    // For these statuses the navigation and search stay hidden and only the
                    // animation's description changes; Stop is not called. IsCompleteLoaded also
                    // stays false on this path.
                    if (deviceStatus is DeviceStatus_e.OFFLINE or DeviceStatus_e.OBSOLETE or DeviceStatus_e.BLOCKED)
                    {
                        ImgGifPageEvents.SetDescription(GetStatusMessage(deviceStatus));

                        BOTTOM_MAINTAB.Visibility = Visibility.Collapsed;
                        TOP_MAINTAB.Visibility = Visibility.Collapsed;
                        brdSearchArea.Visibility = Visibility.Collapsed;
                        btnSearch.Visibility = Visibility.Collapsed;
                    }
                    else
                    {
                        // Visibility is applied before the tabs appear, so only permitted section
                        // buttons are shown.
                        UpdateSectionVisibility();
                        ImgGifPageEvents.Stop();
                        TabContent.Visibility = Visibility.Visible;
                        BOTTOM_MAINTAB.Visibility = Visibility.Visible;
                        TOP_MAINTAB.Visibility = Visibility.Visible;
                        btnSearch.Visibility = Visibility.Visible;

                        // Opens a section when none has been opened yet or the open one has lost
                        // access. The default section is tried first, then the first visible
                        // stored button.
                        if (CurrentOpenedTab == Sections_e.Undefined || !StorageManager.Instance.AUTH.CurrentDevice.SectionsAccess[CurrentOpenedTab])
                        {
                            if (_sectionsButtons.TryGetValue(CGenerals.DefaultSection, out var btn))
                            {
                                // Raising Click runs OnMainSectionContentChange_Click_Event
                                // exactly as a user click would.
                                btn.RaiseEvent(new RoutedEventArgs(Button.ClickEvent));
                            }
                            else
                            {
                                var firstButton = _sectionsButtons.Values.FirstOrDefault(btn => btn.Visibility == Visibility.Visible);
                                if (firstButton != null)
                                {
                                    firstButton.RaiseEvent(new RoutedEventArgs(Button.ClickEvent));
                                }
                            }
                        }

                        IsCompleteLoaded = true;
                    }
                }
                catch (Exception ex)
                {
                    // On any failure the animation stops and the generic load-failed message
                    // replaces it, and the exception is logged.
                    ImgGifPageEvents.Stop();
                    ImgGifPageEvents.SetDescription(LocalesManager.CurrentLocale.GENERAL.ON_LOAD_FAILED_MESSAGE);
                    await (MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(new Log()
                    {
                        Name = "FINISHLOADING-ERROR",
                        Value = ex.ToString(),
                        Category = LogCategory_e.Error,
                    }));
                }
            });
        }
        /// <summary>
        /// Any status other than the three blocking ones falls back to the loading message.
        /// </summary>
        private string GetStatusMessage(DeviceStatus_e status)
        {
            return status switch
            {
                DeviceStatus_e.OFFLINE => LocalesManager.CurrentLocale.GENERAL.ON_CONNECTION_OFFLINE_MESSAGE,
                DeviceStatus_e.OBSOLETE => LocalesManager.CurrentLocale.GENERAL.ON_CURRENT_INSTALLED_VERSION_IS_OBSOLETE_MESSAGE,
                DeviceStatus_e.BLOCKED => LocalesManager.CurrentLocale.GENERAL.ON_DEVICE_IS_BLOCKED_MESSAGE,
                _ => LocalesManager.CurrentLocale.GENERAL.LOADING_MESSAGE,
            };
        }

        /// <summary>
        /// Moves section buttons between the bottom bar and the extended panel. A row fits while
        /// ActualWidth / count / tolerance stays at or above 1. All Button children are counted,
        /// including collapsed ones. Example: width 300, tolerance 50, 8 buttons gives 0.75, so the
        /// last button moves out; 7 gives 0.857; 6 gives 1.0 and stops. Step 2 tests 7 (0.857), so
        /// nothing is restored.
        /// </summary>
        public void OnResize_Event(object sender, System.EventArgs e)
        {
            // Before layout gives a real width, the ratios would be meaningless, so nothing moves.
            if (!this.IsLoaded || this.ActualWidth <= 1 || double.IsNaN(this.ActualWidth))
            {
                // Still initializing, skip resize logic for now
                return;
            }

            if (IsCompleteLoaded)
            {
                btnExtend.Visibility = Visibility.Visible;
                var sectionbtntolerance = UIDesignOptions.SECTIONS_BUTTONS_TOLERANCE_WIDTH;
                // === STEP 1: Shrink until fits nicely ===
                int currentCount = BOTTOM_MAINTAB.Children.OfType<Button>().Count();
                // Returns with btnExtend already made visible above.
                if (currentCount == 0)
                    return;

                double squareSize = (this.ActualWidth / currentCount) / sectionbtntolerance;

                while (squareSize < 1 && BOTTOM_MAINTAB.Children.OfType<Button>().Any())
                {
                    // Remove last with 'some' width, so it goes to EXTENDED panel
                    var elementToMove = BOTTOM_MAINTAB.Children.OfType<Button>().Last();
                    // Overflow buttons get a fixed 40×40 size inside the extended panel.
                    elementToMove.Height = 40;
                    elementToMove.Width = 40;
                    BOTTOM_MAINTAB.Children.Remove(elementToMove);
                    EXTENDED_TAB_ITEMS.Children.Add(elementToMove);

                    currentCount = BOTTOM_MAINTAB.Children.OfType<Button>().Count();
                    if (currentCount == 0)  break;
                    squareSize = (this.ActualWidth / currentCount) / sectionbtntolerance;
                }

                // === STEP 2: Grow again if enough space ===
                double testSquareSize = (this.ActualWidth / (BOTTOM_MAINTAB.Children.OfType<Button>().Count() + 1)) / sectionbtntolerance;

                // Restores one button at a time while one more button would still fit. Since moved
                // buttons were appended, Last returns the most recently moved one, which keeps the
                // original order.
                while (testSquareSize >= 1)
                {
                    if (!EXTENDED_TAB_ITEMS.Children.OfType<Button>().Any()) break; // no children to move back

                    // Restore an item back
                    var elementToRestore = EXTENDED_TAB_ITEMS.Children.OfType<Button>().Last();
                    // NaN returns the button to automatic sizing in the bottom bar.
                    elementToRestore.Height = double.NaN;
                    elementToRestore.Width = double.NaN;
                    EXTENDED_TAB_ITEMS.Children.Remove(elementToRestore);
                    BOTTOM_MAINTAB.Children.Add(elementToRestore);

                    // Recalculate after adding
                    testSquareSize = (this.ActualWidth / (BOTTOM_MAINTAB.Children.OfType<Button>().Count() + 1)) / sectionbtntolerance; // +1 assume new layout
                }

                // The extend button is shown only while something has overflowed.
                if (EXTENDED_TAB_ITEMS.Children.Count == 0)
                    btnExtend.Visibility = Visibility.Collapsed;

            }
            else
            {
                // Before loading completes, every overflow button goes back to the bottom bar and
                // the extend button is hidden.
                foreach (var item in EXTENDED_TAB_ITEMS.Children.OfType<Button>().ToList())
                {
                    EXTENDED_TAB_ITEMS.Children.Remove(item);
                    BOTTOM_MAINTAB.Children.Add(item);
                }
                btnExtend.Visibility = Visibility.Collapsed;
                lblAppTitle.Visibility = Visibility.Visible;
            }
        }
        /// <summary>
        /// Runs the four setup steps on the UI thread in this order. Button wiring needs the tab
        /// map from UI_Loaded, and any exception is swallowed.
        /// </summary>
        public async Task IntializeViews()
        {
            try
            {
                await Dispatcher.InvokeAsync(() =>
                {
                    IntiailizeControllersViews();
                    IntializeSectionButtonsUIAndEvents();
                    InitializeSearchBox();
                    InitializeExtendedSectionButtonEvents();
                });
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// IsInitLoaded is reached only after the loading animation, styles, banner and tab map all
        /// succeed; an exception leaves it false.
        /// </summary>
        private void UI_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                ImgGifPageEvents.Load();
                UIDesignOptions.LoadStyles();
                lblAppTitle.Source = Icons.logo_sybetia_banner.ToImageBitmapimage();
                IntializeSectionsTabControls();

                IsInitLoaded = true;
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Each mapped section's controller receives its TabItem, so the shared browser tab goes to
        /// several controllers.
        /// </summary>
        internal void IntiailizeControllersViews()
        {
            foreach(var controller in _sectionsTabControls)
            {
                CONTROLLERS_MANAGER.InitializeView(controller.Key, controller.Value);
            }
        }
        /// <summary>
        /// A button named btnX is parsed case-insensitively to section X, for example btnTools to
        /// Tools. It gets a handler only when that section has a tab with an MCUIControlTag, or a
        /// web controller for which a tag is created here.
        /// </summary>
        internal void IntializeSectionButtonsUIAndEvents()
        {
            foreach (var btn in GetAllSectionButtons())
            {

                if (btn.Name.StartsWith("btn") && Enum.TryParse(btn.Name.Substring(3), true, out Sections_e section))
                {
                    // Check if we found a matching TabItem for this button
                    if (_sectionsTabControls.TryGetValue(section, out TabItem tab))
                    {
                        // Ensure the TabItem has a tag with the section data
                        var tabTag = tab.Tag as MCUIControlTag;
                        if (tabTag == null)
                        {
                            if (CONTROLLERS_MANAGER.GetSectionController(section) is IMCUIWebController)
                            {
                                // If tag isn't valid, set up a new tag object with correct data
                                tabTag = new MCUIControlTag
                                {
                                    Data = section,
                                };
                                tab.Tag = tabTag;
                            }

                        }

                        if (tabTag != null)
                        {
                            // Set up the button click event handler
                            btn.Click += OnMainSectionContentChange_Click_Event;
                            // Assign the tag to the button
                            btn.Tag = new MCUIControlTag()
                            {
                                ActionType = EventActionType_e.TabSection_Change,
                                Data = section,
                                ParentIdentifier = tabTag.Identifier
                            };

                            // The section's icon is found by name, as ToolSection does for the tool
                            // categories, e.g. Tools gives pane_tools_white.
                            if (btn.Content == null && Icons.ResourceManager.GetObject("pane_" + section.ToString().ToLower() + "_white") is byte[] sectionIcon)
                                btn.Content = new Image { Source = sectionIcon.ToImageBitmapimage() };
                            // The style is applied, then the mouse-leave state is forced so the
                            // button starts drawn as unselected.
                            SectionButtonEvents.UpdateMCDesignStyle(btn);
                            SectionButtonEvents.OnMouseLeave(btn, EventArgs.Empty);
                            _sectionsButtons[section] = btn;
                        }
                    }
                }
            }
        }
        /// <summary>
        /// The box starts with the hint text, which tbSearch_Click clears and tbSearch_MouseLeave
        /// restores.
        /// </summary>
        internal void InitializeSearchBox()
        {
            tbSearch.Text = LocalesManager.CurrentLocale.GENERAL.SEARCHBAR_HINT;
            tbSearch.MouseLeave += tbSearch_MouseLeave;
            tbSearch.Click += tbSearch_Click;
            tbSearch.TextChanged += tbSearch_Change;
            btnSearch.Click += btnSearch_Click;
        }
        internal void InitializeExtendedSectionButtonEvents()
        {
            // The button and the extended panel share the same enter and leave handlers.
            btnExtend.MouseEnter += SectionButtonEvents.OnExtendedButtonMouseEnter;
            btnExtend.MouseLeave += SectionButtonEvents.OnExtendedButtonMouseLeave;

            EXTENDED_TAB_ITEMS.MouseEnter += SectionButtonEvents.OnExtendedButtonMouseEnter;
            EXTENDED_TAB_ITEMS.MouseLeave += SectionButtonEvents.OnExtendedButtonMouseLeave;
        }
        internal void IntializeSectionsTabControls()
        {
            // Only tab-prefixed items count. A later dedicated tab overwrites the shared-browser
            // mapping for its section and vice versa, so item order decides the map.
            foreach (TabItem item in TabContent.Items)
            {
                if (item.Name.StartsWith("tab"))

                    if (item.Name == "tabBrowser")
                    {
                        // Set tag for shared browser if not already set
                        if (item.Tag == null)
                        {
                            // The shared tab's tag carries Sections_e.Undefined, so search in
                            // tbSearch_Change filters the open section's controller while the
                            // browser tab is selected.
                            item.Tag = new MCUIControlTag
                            {
                                Data = Sections_e.Undefined, // Undefined indicates shared/neutral
                                Identifier = "SharedBrowserTab",
                            };
                        }

                        // Register ALL web controllers to point to this single shared tab
                        foreach (Sections_e section in Enum.GetValues(typeof(Sections_e)))
                        {
                            // Every enum value is checked, Undefined included, and every web
                            // controller is pointed at the shared tab.
                            var controller = CONTROLLERS_MANAGER.GetSectionController(section);
                            if (controller is IMCUIWebController)
                            {
                                // All web controllers will share this tab
                                _sectionsTabControls[section] = item;
                            }
                        }
                    }
                    else
                    {
                        // The name after "tab" is parsed case-insensitively; for example tabTools
                        // becomes Tools, with Identifier "Tools".
                        if (Enum.TryParse(item.Name.Substring(3), true, out Sections_e section))
                        {
                            item.Tag = new MCUIControlTag()
                            {
                                Data = section,
                                Identifier = section.ToString()
                            };
                            _sectionsTabControls[section] = item;
                        }
                    }
            }
        }
        public void btnSearch_Click(object sender, EventArgs e)
        {
            // Toggles the search area only while the hint is shown and loading is complete.
            if(SearchHintEnabled && IsCompleteLoaded)
                brdSearchArea.Visibility = brdSearchArea.Visibility == Visibility.Visible ? Visibility.Collapsed : Visibility.Visible;
        }
        public void tbSearch_MouseLeave(object sender, EventArgs e)
        {
            // Only an empty box gets the hint back. Focus is then taken away by toggling Enabled
            // and clearing keyboard focus.
            if (tbSearch.Text == string.Empty)
            {
                tbSearch.Text = LocalesManager.CurrentLocale.GENERAL.SEARCHBAR_HINT;
                tbSearch.ForeColor = ColorsHelper.ConvertColor(System.Windows.Media.Colors.DarkGray);
                SearchHintEnabled = true;
                
                tbSearch.Enabled = false;
                tbSearch.Enabled = true;

                Keyboard.ClearFocus();
            }
        }
        public void tbSearch_Click(object sender, EventArgs e)
        {
            // The first click after loading clears the hint, so text typed afterwards is treated
            // as a query.
            if (SearchHintEnabled && IsCompleteLoaded)
            {
                tbSearch.Text = string.Empty;
                tbSearch.ForeColor = ColorsHelper.ConvertColor(System.Windows.Media.Colors.Black);
                SearchHintEnabled = false;
            }
        }

        public void tbSearch_Change(object sender, EventArgs e)
        {
            var query = tbSearch.Text;
            // Text equal to the hint is treated as an empty query.
            if(tbSearch.Text == LocalesManager.CurrentLocale.GENERAL.SEARCHBAR_HINT)
            {
                query = string.Empty;
            }
            if(!SearchHintEnabled)
            {
                if (TabContent.SelectedItem is TabItem selectedTab &&
                        selectedTab.Tag is MCUIControlTag tag &&
                        tag.Data is Sections_e section)
                {
                    // The shared browser tab carries Undefined, so the filter goes to the
                    // controller of CurrentOpenedTab instead. Example: Parts opened through the
                    // browser tab filters the Parts controller.
                    var targetController = CONTROLLERS_MANAGER.IGetSectionController(section == Sections_e.Undefined ? CurrentOpenedTab : section);
                    targetController?.ApplyFilter(query);
                }
            }         
        }
        /// <summary>
        /// Deselects every stored section button except the one whose Name matches.
        /// </summary>
        public void ClearSectionsButtons(string? ignoreButtonName = null)
        {
            foreach (var btn in _sectionsButtons.Values)
            {
                if (ignoreButtonName != btn.Name)
                {
                    SectionButtonEvents.Unselect(btn);
                }
            }
        }

        /// <summary>
        /// Deselects the others, records the section, shows its tab and selects the button. The
        /// controller's OnOpen is awaited before its saved search is restored.
        /// </summary>
        public async void OnMainSectionContentChange_Click_Event(object sender, EventArgs e)
        {
            if (sender is Button {  } button)
            {
                if (button.Tag is MCUIControlTag { } tag && tag.Data is Sections_e section)
                {
                    ClearSectionsButtons(button.Name);
                    this.CurrentOpenedTab = section;
                    // Buttons get this handler only when their section is in _sectionsTabControls,
                    // so a tab is found here.
                    TabContent.SelectedItem = _sectionsTabControls[section];
                    SectionButtonEvents.Select(button);
                    var controller = CONTROLLERS_MANAGER.IGetSectionController(section);
                    if (controller != null)
                    {
                        await controller.OnOpen();
                        UpdateSearchFilter(controller);
                    }

                   
                }
            }
        }
        
        /// <summary>
        /// Loads the controller's own SearchText into the box. The simulated click clears the hint,
        /// the text is set, and the simulated mouse leave restores the hint if the text is empty.
        /// Example: "" shows the hint; "bolt" stays as the query.
        /// </summary>
        private async void UpdateSearchFilter(IMCUIControllerBase targetController)
        {
            string query = targetController.SearchText;
            tbSearch_Click(tbSearch, null);
            tbSearch.Text = query;
            tbSearch_MouseLeave(tbSearch, null);

            await targetController.ApplyFilter(query);
        }
        private void tbSearch_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {

        }
        public async Task Connect()
        {
            // Connecting only builds the views; loading is finished by OnFinishLoading.
            await IntializeViews();
        }
        public object GetUIElement()
        {
            // The control itself is the element the host displays.
            return this;
        }
        // === NEW METHODS FOR AUTH-DRIVEN VISIBILITY ===
        private void UpdateSectionVisibility()
        {
            // A null access map hides every section button. Otherwise names are parsed
            // case-sensitively, unlike in IntializeSectionButtonsUIAndEvents. Unknown or denied
            // sections are collapsed, and buttons without the btn prefix keep their visibility.
            // The layout is re-fitted afterwards.
            var access = StorageManager.Instance.AUTH.CurrentDevice.SectionsAccess;

            if (access == null)
            {
                // No data → hide everything
                foreach (var btn in GetAllSectionButtons())
                {
                    btn.Visibility = Visibility.Collapsed;
                }
                return;
            }

            foreach (var btn in GetAllSectionButtons())
            {
                if (btn.Name.StartsWith("btn"))
                {
                    if (Enum.TryParse(btn.Name.Substring(3), out Sections_e section))
                    {
                        if (access.TryGetValue(section, out bool isVisible) && isVisible)
                        {
                            btn.Visibility = Visibility.Visible;
                        }
                        else
                        {
                            btn.Visibility = Visibility.Collapsed;
                        }
                    }
                    else
                    {
                        btn.Visibility = Visibility.Collapsed;
                    }
                }
            }

            // Trigger layout recalculation after visibility change
            OnResize_Event(this, EventArgs.Empty);
        }

        private IEnumerable<Button> GetAllSectionButtons()
        {
            // Covers the bottom bar, the extended panel and the top bar, so buttons that have
            // overflowed still get visibility and wiring.
            return BOTTOM_MAINTAB.Children.OfType<Button>()
                .Concat(EXTENDED_TAB_ITEMS.Children.OfType<Button>())
                .Concat(TOP_MAINTAB.Children.OfType<Button>());  // for btnLicenses
        }
        public void UpdateConnectionStatusMessage(string message)
        {
            // Only the loading animation's description changes, for example while a connection is
            // in progress.
            ImgGifPageEvents.SetDescription(message);
        }
    }
}
