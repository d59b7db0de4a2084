using SybeTia.CCLib;
using SybeTia.CCLib.Const;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CCLib.Models;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.Events;
using SybeTia.UserInterface.ViewModels;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// Support: the user's issues (status filter, sort and pages) and the new-issue form, both laid
    /// out in the tabSupport part of WpfInterface.xaml. The form is checked and sent by IssueEvents;
    /// the client answers through SetNewIssue_StatusChange.
    /// </summary>
    internal class SupportController : IMCUI_SupportController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        private FrameworkElement _view;
        private IssuesViewModel _viewModel = new IssuesViewModel();
        private bool _isLoaded = false;

        public string SearchText { get => _viewModel.SearchFilter; }

        public async Task<bool> ApplyFilter(object filter)
        {
            if (filter is string searchFilter)
                _viewModel.SearchFilter = searchFilter;

            return true;
        }

        /// <summary>
        /// The view is the tab's own XAML content, taken back from the panel that holds the inner
        /// tab control once InitializeView has cleared the tab.
        /// </summary>
        public object GetView()
        {
            if (_view != null)
                return _view;

            WpfInterface ui = UIStaticFunctions.MainInstance;
            _view = (FrameworkElement)ui.tabSupportControl.Parent;

            var locale = LocalesManager.CurrentLocale.SECTIONS.SUPPORT;
            ui.lblSupportTitle.Content = locale.TITLE;
            ui.lblSupportTitle.FontWeight = FontWeights.Bold;
            ui.lblSupportTitle.FontSize = 24;
            ui.tbSupportDescription.Text = locale.DESCRIPTION;

            // The toggle swaps the issues list and the form (UIStaticFunctions.OnToggleSectionChange).
            ui.tabSupportIssues.Tag = new MCUIControlTag { Identifier = nameof(ui.tabSupportIssues) };
            ui.tabSupportNewIssueForm.Tag = new MCUIControlTag { Identifier = nameof(ui.tabSupportNewIssueForm) };
            ui.tabSupportControl.SelectedItem = ui.tabSupportIssues;
            ui.tbSupportNewIssueToogleTitle.Text = locale.NEW_ISSUE_TOGGLE_TITLE;
            ui.btnSupportToggleSection.Style = UIDesignOptions.ButtonDefaultStyle;
            ui.btnSupportToggleSection.Tag = new MCUIControlTag
            {
                ActionType = EventActionType_e.TabSection_Change,
                Identifier = nameof(ui.tabSupportNewIssueForm),
                Data = ui.tabSupportControl
            };
            ui.btnSupportToggleSection.Click += UIStaticFunctions.OnToggleSectionChange;
            ui.btnSupportToggleSection.Click += (sender, e) => ui.tbSupportNewIssueToogleTitle.Text =
                ui.tabSupportControl.SelectedItem == ui.tabSupportNewIssueForm ? locale.NEW_ISSUE_TOGGLE_BACK_TITLE : locale.NEW_ISSUE_TOGGLE_TITLE;

            ui.tabSupportIssues.Content = GetIssuesView();
            InitializeNewIssueForm(ui);

            return _view;
        }

        /// <summary>
        /// Status filter and sort over the current page of issues, with the pager below.
        /// </summary>
        private Grid GetIssuesView()
        {
            var locale = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUES_LIST;
            Grid grid = new Grid();
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Star) });
            grid.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });

            ComboBox cbStatus = new ComboBox { Margin = new Thickness(5), Style = UIDesignOptions.ComboboxDefaultStyle };
            cbStatus.Items.Add(new ComboBoxItem { Content = locale.STATUS_ALL, Tag = null });
            cbStatus.Items.Add(new ComboBoxItem { Content = locale.STATUS_OPENED, Tag = IssueStatus_e.Opened });
            cbStatus.Items.Add(new ComboBoxItem { Content = locale.STATUS_EVALUATION, Tag = IssueStatus_e.Evaluation });
            cbStatus.Items.Add(new ComboBoxItem { Content = locale.STATUS_PROCESSING, Tag = IssueStatus_e.Processing });
            cbStatus.Items.Add(new ComboBoxItem { Content = locale.STATUS_CLOSED, Tag = IssueStatus_e.Closed });
            cbStatus.Items.Add(new ComboBoxItem { Content = locale.STATUS_CANCELLED, Tag = IssueStatus_e.Cancelled });
            cbStatus.SelectedIndex = 0;
            cbStatus.SelectionChanged += (sender, e) => _viewModel.StatusFilter = (cbStatus.SelectedItem as ComboBoxItem)?.Tag as IssueStatus_e?;

            ComboBox cbSort = new ComboBox { Margin = new Thickness(5), Style = UIDesignOptions.ComboboxDefaultStyle };
            cbSort.Items.Add(new ComboBoxItem { Content = locale.SORT_DATE, Tag = "Date", ToolTip = locale.SORT_BY_DATE_TOOLTIP });
            cbSort.Items.Add(new ComboBoxItem { Content = locale.SORT_STATUS, Tag = "Status", ToolTip = locale.SORT_BY_STATUS_TOOLTIP });
            cbSort.SelectedIndex = 0;
            cbSort.SelectionChanged += (sender, e) => _viewModel.SortBy = (cbSort.SelectedItem as ComboBoxItem)?.Tag as string ?? "Date";

            Button btnSortDirection = new Button { Margin = new Thickness(5), Width = 24, Content = "▼", Style = UIDesignOptions.ButtonDefaultStyle };
            btnSortDirection.Click += (sender, e) =>
            {
                _viewModel.SortDescending = !_viewModel.SortDescending;
                btnSortDirection.Content = _viewModel.SortDescending ? "▼" : "▲";
            };

            StackPanel toolbar = new StackPanel { Orientation = Orientation.Horizontal };
            toolbar.Children.Add(cbStatus);
            toolbar.Children.Add(cbSort);
            toolbar.Children.Add(btnSortDirection);
            Grid.SetRow(toolbar, 0);

            ScrollViewer scrollViewer = new ScrollViewer { HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled, VerticalScrollBarVisibility = ScrollBarVisibility.Auto };
            scrollViewer.Content = SectionViews.List(_viewModel.CurrentPageIssues, new Converters.IssueToViewConverter());
            Grid.SetRow(scrollViewer, 1);

            Button btnPrevious = new Button { Margin = new Thickness(5), Width = 24, Content = "<", ToolTip = locale.PREVIOUS_PAGE_TOOLTIP, Style = UIDesignOptions.ButtonDefaultStyle };
            btnPrevious.SetBinding(UIElement.IsEnabledProperty, new Binding(nameof(IssuesViewModel.HasPreviousPage)) { Source = _viewModel });
            btnPrevious.Click += (sender, e) => _viewModel.PreviousPage();
            TextBlock txtPagination = new TextBlock { Margin = new Thickness(5), VerticalAlignment = VerticalAlignment.Center };
            txtPagination.SetBinding(TextBlock.TextProperty, new Binding(nameof(IssuesViewModel.PaginationText)) { Source = _viewModel });
            Button btnNext = new Button { Margin = new Thickness(5), Width = 24, Content = ">", ToolTip = locale.NEXT_PAGE_TOOLTIP, Style = UIDesignOptions.ButtonDefaultStyle };
            btnNext.SetBinding(UIElement.IsEnabledProperty, new Binding(nameof(IssuesViewModel.HasNextPage)) { Source = _viewModel });
            btnNext.Click += (sender, e) => _viewModel.NextPage();

            StackPanel pager = new StackPanel { Orientation = Orientation.Horizontal, HorizontalAlignment = HorizontalAlignment.Center };
            pager.Children.Add(btnPrevious);
            pager.Children.Add(txtPagination);
            pager.Children.Add(btnNext);
            Grid.SetRow(pager, 2);

            grid.Children.Add(toolbar);
            grid.Children.Add(scrollViewer);
            grid.Children.Add(pager);
            return grid;
        }

        /// <summary>
        /// Titles, choices and the IssueEvents handlers of the form; the contact fields start with
        /// the last data that passed the check.
        /// </summary>
        private void InitializeNewIssueForm(WpfInterface ui)
        {
            var locale = LocalesManager.CurrentLocale.SECTIONS.SUPPORT.ISSUE_FORM;
            ui.tbSupportNewIssueFormNotes_Title.Text = locale.NOTES;
            ui.tbSupportNewIssueFormProduct_Title.Text = locale.PRODUCT;
            ui.tbSupportNewIssueFormTitle_Title.Text = locale.TITLE;
            ui.tbSupportNewIssueFormDescription_Title.Text = locale.DESCRIPTION;
            ui.tbSupportNewIssueFormRequesterName_Title.Text = locale.REQUESTER_NAME;
            ui.tbSupportNewIssueFormPhoneContact_Title.Text = locale.PHONE_CONTACT;
            ui.tbSupportNewIssueFormEmailContact_Title.Text = $"{locale.EMAIL_CONTACT} ({locale.OPTIONAL_TITLE})";
            ui.btnSupportNewIssueForm_Submit.Content = locale.SUBMIT;
            ui.btnSupportNewIssueForm_Submit.Style = UIDesignOptions.ButtonDefaultStyle;
            ui.stckSupportNewIssueForm_NotListedPanel.Visibility = Visibility.Collapsed;

            FillProducts(ui);
            _viewModel.PropertyChanged += (sender, e) =>
            {
                if (e.PropertyName is nameof(IssuesViewModel.SupportProducts) or nameof(IssuesViewModel.NotListedProducts))
                    FillProducts(ui);
            };

            var lastPhone = PhoneNumberValidator.GetNumberCodeByString(IssueEvents.DefaultIssue.PhoneContact);
            foreach (string countryName in Enum.GetNames(typeof(CountryCallingCodes_e)))
            {
                var code = (CountryCallingCodes_e)Enum.Parse(typeof(CountryCallingCodes_e), countryName);
                if (code == CountryCallingCodes_e.Undefined)
                    continue;

                Label countryLabel = new Label
                {
                    Content = $"+{(int)code} {countryName}",
                    Tag = new MCUIControlTag { ActionType = EventActionType_e.Support_Issue_CountryCode, Data = code }
                };
                ui.cbSupportNewIssueForm_PhoneContact_CountryCode.Items.Add(countryLabel);
                if (code == lastPhone.Key && ui.cbSupportNewIssueForm_PhoneContact_CountryCode.SelectedItem == null)
                    ui.cbSupportNewIssueForm_PhoneContact_CountryCode.SelectedItem = countryLabel;
            }

            ui.tbSupportNewIssueForm_Title.TextChanged += IssueEvents.NewIssueForm_Title_Changed;
            ui.tbSupportNewIssueForm_Description.TextChanged += IssueEvents.NewIssueForm_Descrition_Changed;
            ui.tbSupportNewIssueForm_RequesterName.TextChanged += IssueEvents.NewIssueForm_RequerName_Changed;
            ui.tbSupportNewIssueForm_EmailContact.TextChanged += IssueEvents.NewIssueForm_EmailContact_Changed;
            ui.tbSupportNewIssueForm_PhoneContact_Number.TextChanged += IssueEvents.NewIssueForm_PhoneContact_Changed;
            ui.cbSupportNewIssueForm_PhoneContact_CountryCode.SelectionChanged += IssueEvents.NewIssueForm_PhoneContact_Changed;
            ui.lbSupportNewIssueForm_Product.SelectionChanged += IssueEvents.NewIssueForm_Product_Changed;
            ui.cbSupportNewIssueForm_NotListed_Product.SelectionChanged += IssueEvents.NewIssueForm_Product_Changed;
            ui.tbSupportNewIssueForm_NotListed_CustomName.TextChanged += IssueEvents.NewIssueForm_Product_Changed;
            ui.btnSupportNewIssueForm_Submit.Click += IssueEvents.OnNewNewIssueForm_Submit;

            ui.tbSupportNewIssueForm_RequesterName.Text = IssueEvents.DefaultIssue.RequesterName;
            ui.tbSupportNewIssueForm_EmailContact.Text = IssueEvents.DefaultIssue.EmailContact ?? string.Empty;
            ui.tbSupportNewIssueForm_PhoneContact_Number.Text = lastPhone.Value;
        }

        /// <summary>
        /// The product lists hold the products' own views, whose tags carry the product that
        /// IssueEvents reads from the selection.
        /// </summary>
        private void FillProducts(WpfInterface ui)
        {
            ui.lbSupportNewIssueForm_Product.Items.Clear();
            foreach (var product in _viewModel.SupportProducts)
                ui.lbSupportNewIssueForm_Product.Items.Add(product.GetView());

            ui.cbSupportNewIssueForm_NotListed_Product.Items.Clear();
            foreach (var product in _viewModel.NotListedProducts)
            {
                UIElement productView = product.GetView();
                ui.cbSupportNewIssueForm_NotListed_Product.Items.Add(productView);
                if (product.Product == _viewModel.DefaultNotListedProduct?.Product)
                    ui.cbSupportNewIssueForm_NotListed_Product.SelectedItem = productView;
            }
        }

        /// <summary>
        /// The client's answer to a sent issue, shown in the form's notes box.
        /// </summary>
        public Task SetNewIssue_StatusChange(IssueCreateRequestStatus_e status, string description)
        {
            return MCContext.APPINSTANCE.USERINTERFACE.Dispatcher.InvokeAsync(() =>
            {
                Border notes = UIStaticFunctions.MainInstance.tbSupportNewIssueFormNotes_Status;
                (Color border, Color background) = status switch
                {
                    IssueCreateRequestStatus_e.Success => (Colors.SeaGreen, Colors.Honeydew),
                    IssueCreateRequestStatus_e.Failed => (Colors.IndianRed, Colors.MistyRose),
                    _ => (Colors.CadetBlue, Colors.LightBlue),
                };
                notes.Visibility = Visibility.Visible;
                notes.BorderBrush = new SolidColorBrush(border);
                notes.Background = new SolidColorBrush(background);
                if (notes.Child is TextBlock notesText)
                    notesText.Text = $"({DateTime.Now}) {description}";
            });
        }

        public async Task<bool> OnOpen()
        {
            if (_isLoaded)
                return true;

            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController.GetSectionInformation(Sections_e.Support);
                _isLoaded = true;
                return true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log { Name = "MCUI-SUPPORTCONTROLLER-LOAD", Category = LogCategory_e.Error, Value = ex.ToString() });
                return false;
            }
        }

        public void Dispose()
        {
        }
    }
}
