/*
 * Builds a WPF settings page whose controls all bind to one SettingsViewModel, created with the
 * controller, and passes update-related callbacks to that view model on the UI dispatcher. GetView
 * builds the visual tree once: a title row and a scrolling grid of four rows (language, automatic
 * updates, update channel, version check block). Each Add*View helper writes into the shared
 * _gridSettings field, so those helpers need GetView to have created that grid first. OnOpen asks
 * the client's data controller for the settings section and logs any exception instead of throwing
 * it. Dispose drops the cached tree but keeps the view model, so a later GetView rebuilds controls
 * from the view model's current state.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using SybeTia.UserInterface.Helpers;
using SybeTia.UserInterface.ViewModels;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;

namespace SybeTia.UserInterface.Controllers
{
    class SettingController : IMCUI_SettingController
    {
        public Guid Identifier { get; set; } = Guid.NewGuid();

        /// <summary>
        /// Only ApplyFilter writes this, and nothing in this class reads it to hide or show
        /// settings rows.
        /// </summary>
        public string SearchText { get; private set; } = string.Empty;

        /// <summary>
        /// The inner grid that every Add*View helper appends to; it is null before GetView builds
        /// it and again after Dispose, so the helpers only work when called from inside GetView.
        /// </summary>
        private Grid _gridSettings;

        /// <summary>
        /// Cached root of the page; once set, GetView returns it as is, so the tree is built at
        /// most once between Dispose calls.
        /// </summary>
        private Grid _view;

        /// <summary>
        /// The binding source for every control on the page; it is created in the constructor and
        /// never cleared, so settings state outlives the visual tree.
        /// </summary>
        private SettingsViewModel _viewModel;

        public SettingController()
        {
            _viewModel = new SettingsViewModel();
        }

        public object GetView()
        {
            // Returning the cached grid stops repeated calls from adding a second set of controls
            // and event handlers to the same view model.
            if (_view != null)
            {
                return _view;
            }

            _view = new Grid();
            // Row 0 sizes to the title, and row 1 takes whatever height remains, which bounds the
            // ScrollViewer so its vertical bar can appear when the settings overflow.
            _view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            _view.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Star) });
            _view.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star) });

            Label lblTitle = new Label()
            {
                Content = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.TITLE,
                FontWeight = FontWeights.Bold,
                FontSize = 24
            };

            Grid.SetRow(lblTitle, 0);
            _view.Children.Add(lblTitle);

            // NaN for width and height means Auto, so the viewer fills its cell; with the
            // horizontal bar disabled, content is measured at the viewport width, so wrapping text
            // blocks wrap instead of scrolling sideways.
            ScrollViewer scValues = new ScrollViewer()
            {
                HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled,
                VerticalScrollBarVisibility = ScrollBarVisibility.Auto,
                HorizontalAlignment = HorizontalAlignment.Stretch,
                Height = double.NaN,
                Width = double.NaN
            };

            // Left and top alignment keep the settings grid at its natural size in the viewer's
            // corner instead of stretching, so the column MinWidth and MaxWidth limits decide its
            // width.
            _gridSettings = new Grid()
            {
                Margin = new Thickness(5),
                HorizontalAlignment = HorizontalAlignment.Left,
                VerticalAlignment = VerticalAlignment.Top
            };
            _gridSettings.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            _gridSettings.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            _gridSettings.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            _gridSettings.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            // Both columns share space equally, and each is clamped to 130–300 pixels, so label
            // plus control span 260 to 600 device-independent pixels, not counting the 5-pixel
            // margin.
            _gridSettings.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star), MinWidth = 130, MaxWidth = 300 });
            _gridSettings.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star), MinWidth = 130, MaxWidth = 300 });

            // Each helper places its controls in the row it is given, so the order of these calls
            // is the order of rows on screen, and the index must stay within the four Auto rows
            // defined above.
            int intRowIndex = 0;
            AddLocalesSettingView(intRowIndex);
            intRowIndex++;
            AddAutomaticUpdatesSettingView(intRowIndex);
            intRowIndex++;
            AddUpdateTypeView(intRowIndex);
            intRowIndex++;
            AddCheckUpdatesView(intRowIndex);

            scValues.Content = _gridSettings;
            Grid.SetRow(scValues, 1);
            _view.Children.Add(scValues);

            return _view;
        }

        public async Task<bool> AddContent(object Content)
        {
            return true;
        }

        /// <summary>
        /// Only a string filter is stored; any other type, null included, returns false and leaves
        /// SearchText unchanged.
        /// </summary>
        public async Task<bool> ApplyFilter(object filter)
        {
            if (filter is string strFilter)
            {
                SearchText = strFilter;
                return true;
            }

            return false;
        }

        /// <summary>
        /// With ConfigureAwait(false), the code after the await may run off the UI thread, which is
        /// harmless here because nothing after it touches a control; any exception is logged under
        /// a fixed name and reported as false, not rethrown.
        /// </summary>
        public async Task<bool> OnOpen()
        {
            try
            {
                await MCContext.APPINSTANCE.CLIENT.DataController
                    .GetSectionInformation(Sections_e.Settings).ConfigureAwait(false);
                return true;
            }
            catch (Exception ex)
            {
                await MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log
                {
                    Value = ex.ToString(),
                    Category = LogCategory_e.Error,
                    Name = "MC-SETTINGSCONTROLLER-LOAD"
                });

                return false;
            }
        }

        public async Task<bool> RemoveContent(object Id)
        {
            return true;
        }

        public async Task<bool> Request(object data)
        {
            return true;
        }

        /// <summary>
        /// Fills one row with an update-channel caption and a combo box whose items carry their
        /// MCVersionType_e value in Tag. A handler, not a binding, pushes the choice into the view
        /// model, so a later change to UpdateType on the view model does not move the selection.
        /// </summary>
        private void AddUpdateTypeView(int rowindex)
        {
            TextBlock lblUpdateTypeTitle = new TextBlock()
            {
                Text = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.UPDATE_TYPE_TITLE,
                Margin = new Thickness(5),
                TextWrapping = TextWrapping.Wrap,
                TextAlignment = TextAlignment.Justify
            };

            ComboBox chkUPDATE_TYPE = new ComboBox() { Margin = new Thickness(5), HorizontalAlignment = HorizontalAlignment.Stretch, VerticalAlignment = VerticalAlignment.Stretch };
            // Items.Add returns the new item's position, so the stable and latest indices come out
            // as 0 and 1 here and are used below instead of literal numbers.
            int intStableIndex = chkUPDATE_TYPE.Items.Add(new Label
            {
                Content = LocalesManager.CurrentLocale.GENERAL.VERSION_TYPE_STABLE_TITLE,
                Tag = MCVersionType_e.Stable
            });
            int intLatestIndex = chkUPDATE_TYPE.Items.Add(new Label
            {
                Content = LocalesManager.CurrentLocale.GENERAL.VERSION_TYPE_LATEST_TITLE,
                Tag = MCVersionType_e.Latest
            });

            // Any UpdateType other than Latest selects the stable item, so the box never starts
            // with nothing selected.
            chkUPDATE_TYPE.SelectedIndex = _viewModel.UpdateType == MCVersionType_e.Latest ? intLatestIndex : intStableIndex;
            // The handler is attached after SelectedIndex is set, so the initial selection does
            // not write back to the view model; the two type checks skip the write if the item is
            // not a Label or its tag is not an MCVersionType_e.
            chkUPDATE_TYPE.SelectionChanged += (sender, e) =>
            {
                if(chkUPDATE_TYPE.SelectedItem is Label lblSelected)
                {
                    if(lblSelected.Tag is MCVersionType_e eSelectedValue)
                    {
                        _viewModel.UpdateType = eSelectedValue;
                    }
                }
            };

            Grid.SetColumn(lblUpdateTypeTitle, 0);
            Grid.SetRow(lblUpdateTypeTitle, rowindex);
            Grid.SetColumn(chkUPDATE_TYPE, 1);
            Grid.SetRow(chkUPDATE_TYPE, rowindex);

            _gridSettings.Children.Add(lblUpdateTypeTitle);
            _gridSettings.Children.Add(chkUPDATE_TYPE);
        }

        /// <summary>
        /// Binds the check box two-way to AutomaticUpdates, so the box takes its starting state
        /// from that property and each click writes the new value back.
        /// </summary>
        private void AddAutomaticUpdatesSettingView(int rowIndex)
        {
            TextBlock lblAutomaticUpdatesTitle = new TextBlock()
            {
                Text = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.AUTOMATIC_UPDATES_TITLE,
                Margin = new Thickness(5),
                TextWrapping = TextWrapping.Wrap,
                TextAlignment = TextAlignment.Justify
            };

            CheckBox chkAUTOMATIC_UPDATES = new CheckBox() { Margin = new Thickness(5), HorizontalAlignment = HorizontalAlignment.Stretch, VerticalAlignment = VerticalAlignment.Stretch };
            chkAUTOMATIC_UPDATES.SetBinding(CheckBox.IsCheckedProperty,
                new Binding("AutomaticUpdates")
                {
                    Source = _viewModel,
                    Mode = BindingMode.TwoWay
                });

            Grid.SetColumn(lblAutomaticUpdatesTitle, 0);
            Grid.SetRow(lblAutomaticUpdatesTitle, rowIndex);
            Grid.SetColumn(chkAUTOMATIC_UPDATES, 1);
            Grid.SetRow(chkAUTOMATIC_UPDATES, rowIndex);

            _gridSettings.Children.Add(lblAutomaticUpdatesTitle);
            _gridSettings.Children.Add(chkAUTOMATIC_UPDATES);
        }

        private void AddLocalesSettingView(int rowindex)
        {
            TextBlock lblLocalesTitle = new TextBlock()
            {
                Text = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.LOCALES_TITLE,
                Margin = new Thickness(5),
                TextWrapping = TextWrapping.Wrap,
                TextAlignment = TextAlignment.Justify
            };

            ComboBox cmbLocales = new ComboBox() { Margin = new Thickness(5), HorizontalAlignment = HorizontalAlignment.Stretch, VerticalAlignment = VerticalAlignment.Stretch };
            // ItemsSource comes from LocalesList, and SelectedItem is bound two-way to
            // SelectedLocale; the combo box only shows a selection when SelectedLocale equals one
            // of the list's items.
            cmbLocales.SetBinding(ItemsControl.ItemsSourceProperty, new Binding("LocalesList") { Source = _viewModel });
            cmbLocales.SetBinding(Selector.SelectedItemProperty,
                new Binding("SelectedLocale")
                {
                    Source = _viewModel,
                    Mode = BindingMode.TwoWay
                });

            Grid.SetColumn(lblLocalesTitle, 0);
            Grid.SetRow(lblLocalesTitle, rowindex);
            Grid.SetColumn(cmbLocales, 1);
            Grid.SetRow(cmbLocales, rowindex);

            _gridSettings.Children.Add(lblLocalesTitle);
            _gridSettings.Children.Add(cmbLocales);
        }

        /// <summary>
        /// Builds a nested grid of three rows and three columns. Row 0 holds the current and latest
        /// version headers, row 1 their values plus the check button, and row 2 a message across
        /// the first two columns plus the update-now button in the third.
        /// </summary>
        private void AddCheckUpdatesView(int rowindex)
        {
            Grid gridCheckForUpdates = new Grid()
            {
                Height = double.NaN,
                Width = double.NaN,
                Margin = new Thickness(0, 20, 0, 0),
                HorizontalAlignment = HorizontalAlignment.Stretch,
                VerticalAlignment = VerticalAlignment.Stretch                
            };

            gridCheckForUpdates.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            gridCheckForUpdates.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            gridCheckForUpdates.RowDefinitions.Add(new RowDefinition() { Height = new GridLength(1, GridUnitType.Auto) });
            // The two version columns share width equally within 70–100 pixels each, and the Auto
            // third column sizes to the wider of the two buttons.
            gridCheckForUpdates.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star), MinWidth = 70, MaxWidth = 100 });
            gridCheckForUpdates.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Star), MinWidth = 70, MaxWidth = 100 });
            gridCheckForUpdates.ColumnDefinitions.Add(new ColumnDefinition() { Width = new GridLength(1, GridUnitType.Auto) });

            TextBlock lblCurrentVersionTitle = new TextBlock()
            {
                Text = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.CURRENT_VERSION_TITLE,
                TextWrapping = TextWrapping.Wrap,
                TextAlignment = TextAlignment.Justify,
                Padding = new Thickness(2),
                Background = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightGray)
            };
            Grid.SetColumn(lblCurrentVersionTitle, 0);
            Grid.SetRow(lblCurrentVersionTitle, 0);
            gridCheckForUpdates.Children.Add(lblCurrentVersionTitle);

            TextBlock txtCurrentVersion = new TextBlock()
            {
                TextWrapping = TextWrapping.Wrap,
                TextAlignment = TextAlignment.Center,
                Padding = new Thickness(2)
            };
            // The binding has no Mode, so a TextBlock's default one-way flow applies, and the text
            // follows CurrentVersion without writing back.
            txtCurrentVersion.SetBinding(TextBlock.TextProperty, new Binding("CurrentVersion") { Source = _viewModel });

            Grid.SetColumn(txtCurrentVersion, 0);
            Grid.SetRow(txtCurrentVersion, 1);
            gridCheckForUpdates.Children.Add(txtCurrentVersion);

            TextBlock lblLatestAvailableVersionTitle = new TextBlock()
            {
                TextWrapping = TextWrapping.Wrap,
                TextAlignment = TextAlignment.Justify,
                Padding = new Thickness(2),
                Background = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.LightGray),
                Text = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.LAST_AVAILABLE_VERSION_TITLE
            };
            Grid.SetColumn(lblLatestAvailableVersionTitle, 1);
            Grid.SetRow(lblLatestAvailableVersionTitle, 0);
            gridCheckForUpdates.Children.Add(lblLatestAvailableVersionTitle);

            TextBlock txtLatestVersion = new TextBlock()
            {
                TextWrapping = TextWrapping.Wrap,
                TextAlignment = TextAlignment.Center,
                Padding = new Thickness(2)
            };
            // While LatestVersion is null, the path LatestVersion.Version resolves to nothing and
            // the cell stays empty; the cell's colour comes separately from the view model's
            // LatestVersionBackground brush.
            txtLatestVersion.SetBinding(TextBlock.TextProperty, new Binding("LatestVersion.Version") { Source = _viewModel });
            txtLatestVersion.SetBinding(TextBlock.BackgroundProperty, new Binding("LatestVersionBackground") { Source = _viewModel });
            Grid.SetColumn(txtLatestVersion, 1);
            Grid.SetRow(txtLatestVersion, 1);
            gridCheckForUpdates.Children.Add(txtLatestVersion);



            TextBlock txtVersionCheckMessage = new TextBlock()
            {
                TextWrapping = TextWrapping.Wrap,
                TextAlignment = TextAlignment.Center,
                Padding = new Thickness(2)
            };
            txtVersionCheckMessage.SetBinding(TextBlock.TextProperty, new Binding("VersionCheckMessage") { Source = _viewModel });
            Grid.SetRow(txtVersionCheckMessage, 2);
            Grid.SetColumn(txtVersionCheckMessage, 0);
            // Spanning columns 0 and 1 lets the status message use the full width under both
            // version cells, leaving column 2 for the update-now button.
            Grid.SetColumnSpan(txtVersionCheckMessage, 2);
            gridCheckForUpdates.Children.Add(txtVersionCheckMessage);

            Button btnCheckforupdates = new Button
            {
                Content = new TextBlock
                {
                    Padding = new Thickness(5),
                    Text = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.CHECK_FOR_UPDATES_TITLE
                },
                Margin = new Thickness(5, 0, 0, 0),
                Style = UIDesignOptions.ButtonDefaultStyle
            };
            Grid.SetRow(btnCheckforupdates, 1);
            Grid.SetColumn(btnCheckforupdates, 2);
            // The button is disabled while the await is pending, so a second click cannot start
            // another check until CheckForUpdatesAsync completes.
            btnCheckforupdates.Click += async (sender, e) =>
            {
                btnCheckforupdates.IsEnabled = false;
                await _viewModel.CheckForUpdatesAsync();
                btnCheckforupdates.IsEnabled = true;
            };

            gridCheckForUpdates.Children.Add(btnCheckforupdates);

            Button btnUpdateNow = new Button
            {
                Content = new TextBlock
                {
                    Padding = new Thickness(5),
                    Text = LocalesManager.CurrentLocale.SECTIONS.SETTINGS.UPDATE_NOW_TITLE
                },
                Margin = new Thickness(5, 5, 0, 0),
                Style = UIDesignOptions.ButtonDefaultStyle
            };
            // Unlike the check button, this handler does not disable its own button; the binding
            // below keeps it disabled only while the view model's IsUpdating is true, through the
            // inverse converter.
            btnUpdateNow.Click += async (sender, e) =>
            {
                await _viewModel.UpdateNowAsync();
            };

            // Butonun görünürlük ve enable durumunu bind et
            btnUpdateNow.SetBinding(Button.IsEnabledProperty,
                new Binding("IsUpdating")
                {
                    Source = _viewModel,
                    Converter = new Converters.InverseBooleanConverter()
                });

            // BooleanToVisibilityConverter maps false to Collapsed, so the button takes no space
            // until IsUpdateAvailable becomes true.
            btnUpdateNow.SetBinding(Button.VisibilityProperty,
                new Binding("IsUpdateAvailable")
                {
                    Source = _viewModel,
                    Converter = new System.Windows.Controls.BooleanToVisibilityConverter()
                });

            Grid.SetRow(btnUpdateNow, 2);
            Grid.SetColumn(btnUpdateNow, 2);
            gridCheckForUpdates.Children.Add(btnUpdateNow);

            // These four borders are added after the text blocks that share their cells, so they
            // draw on top as 1-pixel black outlines; with no background they leave the text
            // underneath visible.
            Border currentVersionLbl = new Border { Height = double.NaN, Width = double.NaN, BorderThickness = new Thickness(1), BorderBrush = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black) };
            Grid.SetRow(currentVersionLbl, 0);
            Grid.SetColumn(currentVersionLbl, 0);
            gridCheckForUpdates.Children.Add(currentVersionLbl);

            Border latestVersionLbl = new Border { Height = double.NaN, Width = double.NaN, BorderThickness = new Thickness(1), BorderBrush = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black) };
            Grid.SetRow(latestVersionLbl, 0);
            Grid.SetColumn(latestVersionLbl, 1);
            gridCheckForUpdates.Children.Add(latestVersionLbl);

            Border currentVersionTextbox = new Border { Height = double.NaN, Width = double.NaN, BorderThickness = new Thickness(1), BorderBrush = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black) };
            Grid.SetRow(currentVersionTextbox, 1);
            Grid.SetColumn(currentVersionTextbox, 0);
            gridCheckForUpdates.Children.Add(currentVersionTextbox);

            Border latestVersionTextbox = new Border { Height = double.NaN, Width = double.NaN, BorderThickness = new Thickness(1), BorderBrush = new System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Black) };
            Grid.SetRow(latestVersionTextbox, 1);
            Grid.SetColumn(latestVersionTextbox, 1);
            gridCheckForUpdates.Children.Add(latestVersionTextbox);

            // Spanning both settings columns gives the version block the full width of the
            // settings grid rather than one 130–300 pixel column.
            Grid.SetRow(gridCheckForUpdates, rowindex);
            Grid.SetColumn(gridCheckForUpdates, 0);
            Grid.SetColumnSpan(gridCheckForUpdates, 2);
            _gridSettings.Children.Add(gridCheckForUpdates);
        }

        /// <summary>
        /// Callbacks can arrive off the UI thread, so the dispatcher runs the view model's handler
        /// on the thread that owns the bound controls; the returned task completes once that
        /// handler has run.
        /// </summary>
        public Task OnReceivedCheckForUpdatesResponse(CCLib.Models.MCVersion version)
        {
            return MCContext.APPINSTANCE.USERINTERFACE.Dispatcher.InvokeAsync(() =>
            {
                _viewModel.OnReceivedCheckForUpdatesResponse(version);
            });
        }

        public Task OnReceivedUpdateNowResponse(CCLib.Models.UpdateNowResponse response)
        {
            return MCContext.APPINSTANCE.USERINTERFACE.Dispatcher.InvokeAsync(() =>
            {
                _viewModel.OnReceivedUpdateNowResponse(response);
            });
        }

        /// <summary>
        /// Uses the same dispatcher hand-off as the two callbacks above, so progress reports change
        /// bound properties only on the UI thread.
        /// </summary>
        public Task OnUpdateInProgress(CCLib.Models.UpdateInProgressInfo info)
        {
            return MCContext.APPINSTANCE.USERINTERFACE.Dispatcher.InvokeAsync(() =>
            {
                _viewModel.OnUpdateInProgress(info);
            });
        }

        /// <summary>
        /// Clears only the two cached visual references; the view model and its state stay, so a
        /// later GetView starts from the settings the user already chose.
        /// </summary>
        public void Dispose()
        {
            this._view = null;
            this._gridSettings = null;
        }
    }
}
