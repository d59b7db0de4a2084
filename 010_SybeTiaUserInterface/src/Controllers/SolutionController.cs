/*
 * Builds and serves a WPF view that lists solutions, and passes a search filter to the view model
 * behind it. GetView builds the visual tree once and binds an ItemsControl to the view model's
 * FilteredView, so a filter set through ApplyFilter reaches the list through the view model.
 * OnOpen asks the client's data controller for the solutions section only until one request
 * succeeds. A failure is logged and returns false, and the next open tries again. Dispose drops
 * the cached view, so the next GetView builds a new grid over the same view model.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Helpers;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Models.Locales;
using SybeTia.UserInterface.ViewModels;
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// Handles the interaction between the SolutionsViewModel and the UI for solutions
    /// </summary>
    internal class SolutionController : IMCUI_SolutionController
    {
        /// <summary>
        /// Each instance gets a new Guid, and callers can replace it.
        /// </summary>
        public Guid Identifier { get; set; } = Guid.NewGuid();

        private Grid _view;
        private SolutionsViewModel _viewModel;
        /// <summary>
        /// Set only after the section request succeeds, so a failed load is retried on the next
        /// OnOpen.
        /// </summary>
        private bool _isLoaded = false;

        public SolutionController() 
        {
            _viewModel = new SolutionsViewModel();
        }

        /// <summary>
        /// Shows current search filter
        /// </summary>
        public string SearchText { get => _viewModel.SearchFilter; }

        public async Task<bool> AddContent(object Content)
        {
            return true;
        }

        public async Task<bool> ApplyFilter(object filter)
        {
            // A filter that is not a string is ignored, yet the method still returns true.
            if(filter is string searchFilter)
                _viewModel.SearchFilter = searchFilter;

            return true;
        }
        
        public void Dispose()
        {
            // Only the view cache is cleared; the view model and the loaded flag are kept.
            _view = null;
        }

        public object GetView()
        {
            // Returns the cached grid so repeated calls share one visual tree.
            if (_view != null)
                return _view;
         
            Grid viewRootElement = new Grid();
            // Row 0 sizes to the title and row 1 takes the remaining height for the list.
            viewRootElement.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            viewRootElement.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Star) });
            viewRootElement.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });

            Label viewTitleLabel = new Label { FontWeight = FontWeights.Bold, FontSize = 24, Content = LocalesManager.CurrentLocale.SECTIONS.SOLUTIONS.TITLE };
            Grid.SetRow(viewTitleLabel, 0);

            // Horizontal scrolling is disabled, so items are limited to the available width.
            ScrollViewer scrollViewer = new ScrollViewer { HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled, VerticalScrollBarVisibility = ScrollBarVisibility.Auto, HorizontalAlignment = HorizontalAlignment.Stretch };

            ItemsControl list = new ItemsControl { HorizontalAlignment = HorizontalAlignment.Stretch, ItemsSource = _viewModel.FilteredView, ItemsPanel = new ItemsPanelTemplate(new FrameworkElementFactory(typeof(StackPanel))) };
            list.ItemTemplate = new DataTemplate
            {
                VisualTree = new FrameworkElementFactory(typeof(ContentPresenter))
            };
            // A binding with no Path hands each item itself to the converter, which turns a
            // solution into its visual.
            list.ItemTemplate.VisualTree.SetBinding(ContentPresenter.ContentProperty, new System.Windows.Data.Binding { Converter = new Converters.SolutionToViewConverter() });
            Grid.SetRow(scrollViewer, 1);
            scrollViewer.Content = list;

            viewRootElement.Children.Add(viewTitleLabel);
            viewRootElement.Children.Add(scrollViewer);

            _view = viewRootElement;

            return _view;
        }

        public async Task<bool> OnOpen()
        {
            if (_isLoaded)
                return true;

            try
            {
                // The returned value is not used; success means only that the call did not throw.
                await MCContext.APPINSTANCE.CLIENT.DataController.GetSectionInformation(CLib.Const.Sections_e.Solutions);
                _isLoaded = true;
                return true;
            }
            catch(Exception ex)
            {
                await MCContext.APPINSTANCE?.CLIENT.Logger.RegisterNewLog(new CLib.Models.Log { Name = "MCUI-SOLUTIONCONTROLLER-LOAD", Category = CLib.Const.LogCategory_e.Error, Value = ex.ToString() } );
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
    }
}
