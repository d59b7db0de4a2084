using SolidWorks.Interop.swconst;
using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.Events;
using SybeTia.UserInterface.Models;
using SybeTia.UserInterface.ViewModels;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using System.Windows.Media;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// The tools: category buttons over the list of tool rows. A row's open and config buttons ask
    /// the client for a tab change, and the client answers through ChangeToolTab, which shows the
    /// tool's views from the Executer under the row (and runs the tool when it is opened).
    /// </summary>
    internal class ToolController : IMCUI_ToolController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        private Grid _view;
        private WrapPanel _sectionsPanel;
        private ScrollViewer _toolsScrollViewer;
        private ToolsViewModel _viewModel = new ToolsViewModel();
        private bool _isLoaded = false;

        public string SearchText { get => _viewModel.SearchFilter; }

        /// <summary>
        /// A string is the search text; a document type comes from the add-in when the open
        /// document changes.
        /// </summary>
        public async Task<bool> ApplyFilter(object filter)
        {
            if (filter is string searchFilter)
                _viewModel.SearchFilter = searchFilter;
            else if (filter is swDocumentTypes_e openedDoc)
                _viewModel.CurrentOpenedDoc = openedDoc;

            return true;
        }

        public object GetView()
        {
            if (_view != null)
                return _view;

            _view = new Grid();
            _view.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            _view.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            _view.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Star) });

            Label viewTitleLabel = new Label { FontWeight = FontWeights.Bold, FontSize = 24, Content = LocalesManager.CurrentLocale.SECTIONS.TOOLS.TITLE };
            Grid.SetRow(viewTitleLabel, 0);

            _sectionsPanel = new WrapPanel { HorizontalAlignment = HorizontalAlignment.Center };
            foreach (ToolsSections_e section in Enum.GetValues(typeof(ToolsSections_e)))
            {
                Button sectionButton = new ToolSection { Id = section, parentId = Identifier.ToString() }.GetView();
                sectionButton.Click += OnToolSectionChange_Click_Event;
                SectionButtonEvents.UpdateMCDesignStyle(sectionButton);
                // The template, and with it the BORDER that shows the selection, exists once loaded.
                sectionButton.Loaded += (sender, e) =>
                {
                    if (section == _viewModel.CurrentToolSection)
                        SectionButtonEvents.Select(sectionButton);
                };
                _sectionsPanel.Children.Add(sectionButton);
            }
            Grid.SetRow(_sectionsPanel, 1);

            _toolsScrollViewer = new ScrollViewer { HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled, VerticalScrollBarVisibility = ScrollBarVisibility.Auto, HorizontalAlignment = HorizontalAlignment.Stretch };
            _toolsScrollViewer.Content = SectionViews.List(_viewModel.FilteredView, new Converters.ToolToViewConverter());
            Grid.SetRow(_toolsScrollViewer, 2);

            _view.Children.Add(viewTitleLabel);
            _view.Children.Add(_sectionsPanel);
            _view.Children.Add(_toolsScrollViewer);
            _view.SizeChanged += OnResize;

            return _view;
        }

        /// <summary>
        /// Keeps the list within the height the section has.
        /// </summary>
        public void OnResize(object sender, EventArgs e)
        {
            if (_toolsScrollViewer != null && _view.ActualHeight > 0)
                _toolsScrollViewer.MaxHeight = Math.Max(0, (_view.ActualHeight - _sectionsPanel.ActualHeight) * UIDesignOptions.TOOL_SCROLLVIEW_RESIZE_FACTOR_BY_AVAILABLE_HEIGHT);
        }

        public void OnToolSectionChange_Click_Event(object sender, EventArgs e)
        {
            if (sender is Button button && button.Tag is MCUIControlTag { Data: ToolsSections_e section })
            {
                _viewModel.CurrentToolSection = section;
                foreach (Button sectionButton in _sectionsPanel.Children.OfType<Button>())
                {
                    if (sectionButton == button)
                        SectionButtonEvents.Select(sectionButton);
                    else
                        SectionButtonEvents.Unselect(sectionButton);
                }
            }
        }

        /// <summary>
        /// Asking again for the tab already shown collapses it. A tab's views are asked from the
        /// Executer the first time the tab is shown in the row.
        /// </summary>
        public async Task ChangeToolTab(string ToolID, MCUIToolTab_e tab)
        {
            Tool? tool = _viewModel.UICollection.FirstOrDefault(t => t.ID == ToolID);
            if (tool == null)
                return;

            tool.CurrentTabStatus = tool.CurrentTabStatus == tab ? MCUIToolTab_e.Collapsed : tab;

            Border? row = FindToolRow(_toolsScrollViewer, tool);
            TabControl? tabArea = ((row?.Child as Border)?.Child as Grid)?.Children.OfType<TabControl>().FirstOrDefault();
            if (tabArea == null)
                return;

            if (tool.CurrentTabStatus == MCUIToolTab_e.Collapsed)
            {
                tabArea.Visibility = Visibility.Collapsed;
                return;
            }

            TabItem? tabItem = tabArea.Items.OfType<TabItem>().FirstOrDefault(t => t.Tag is MCUIControlTag { Data: MCUIToolTab_e itemTab } && itemTab == tool.CurrentTabStatus);
            if (tabItem == null)
                return;

            // Opening runs the tool: it is loaded on the active document, its main and console views
            // are shown in the Opened tab, then it is executed.
            bool opened = tool.CurrentTabStatus == MCUIToolTab_e.Opened;
            if (opened)
                await Request(ToolID, ExecutionRequestType_e.Load);

            if (tabItem.Content == null && opened)
            {
                StackPanel views = new StackPanel();
                foreach (UIElement? view in new[] { AsView(await Request(ToolID, ExecutionRequestType_e.MainView)), AsView(await Request(ToolID, ExecutionRequestType_e.ConsoleView)) })
                    if (view != null)
                        views.Children.Add(view);
                tabItem.Content = views;
            }
            else if (tabItem.Content == null)
                tabItem.Content = AsView(await Request(ToolID, ExecutionRequestType_e.ConfigView));

            tabArea.SelectedItem = tabItem;
            tabArea.Visibility = Visibility.Visible;

            if (opened)
                await Request(ToolID, ExecutionRequestType_e.Execute);
        }

        private static Task<object> Request(string toolID, ExecutionRequestType_e type) =>
            MCContext.APPINSTANCE.CLIENT.ExecuterController.Request(new MCExecutionRequest() { ToolID = toolID, Type = type });

        /// <summary>
        /// The Executer's tools build Windows Forms views.
        /// </summary>
        private static UIElement? AsView(object toolView) =>
            toolView is System.Windows.Forms.Control formsView ? new WindowsFormsHost { Child = formsView } : toolView as UIElement;

        /// <summary>
        /// The row built by Tool.GetView carries its tool in the tag.
        /// </summary>
        private static Border? FindToolRow(DependencyObject? parent, Tool tool)
        {
            if (parent == null)
                return null;

            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(parent); i++)
            {
                DependencyObject child = VisualTreeHelper.GetChild(parent, i);
                if (child is Border border && border.Tag is MCUIControlTag tag && tag.Data == tool)
                    return border;

                Border? found = FindToolRow(child, tool);
                if (found != null)
                    return found;
            }
            return null;
        }

        public async Task<bool> OnOpen()
        {
            if (_isLoaded)
                return true;

            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController.GetSectionInformation(Sections_e.Tools);
                _isLoaded = true;
                return true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log { Name = "MCUI-TOOLCONTROLLER-LOAD", Category = LogCategory_e.Error, Value = ex.ToString() });
                return false;
            }
        }

        public void Dispose()
        {
            _view = null;
            _sectionsPanel = null;
            _toolsScrollViewer = null;
        }
    }
}
