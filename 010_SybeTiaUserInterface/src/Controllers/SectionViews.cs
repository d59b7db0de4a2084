using System.Collections;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace SybeTia.UserInterface.Controllers
{
    /// <summary>
    /// The layout the section controllers share, as in SolutionController: a bold title row over a
    /// vertically scrolling list whose items are turned into their views by a converter.
    /// </summary>
    internal static class SectionViews
    {
        public static Grid TitledList(string title, IEnumerable itemsSource, IValueConverter converter, bool wrapItems = false)
        {
            Grid viewRootElement = new Grid();
            viewRootElement.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Auto) });
            viewRootElement.RowDefinitions.Add(new RowDefinition { Height = new GridLength(1, GridUnitType.Star) });
            viewRootElement.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });

            Label viewTitleLabel = new Label { FontWeight = FontWeights.Bold, FontSize = 24, Content = title };
            Grid.SetRow(viewTitleLabel, 0);

            ScrollViewer scrollViewer = new ScrollViewer { HorizontalScrollBarVisibility = ScrollBarVisibility.Disabled, VerticalScrollBarVisibility = ScrollBarVisibility.Auto, HorizontalAlignment = HorizontalAlignment.Stretch };
            scrollViewer.Content = List(itemsSource, converter, wrapItems);
            Grid.SetRow(scrollViewer, 1);

            viewRootElement.Children.Add(viewTitleLabel);
            viewRootElement.Children.Add(scrollViewer);
            return viewRootElement;
        }

        /// <summary>
        /// Cards wrap into rows; list rows stack.
        /// </summary>
        public static ItemsControl List(IEnumerable itemsSource, IValueConverter converter, bool wrapItems = false)
        {
            ItemsControl list = new ItemsControl { HorizontalAlignment = HorizontalAlignment.Stretch, ItemsSource = itemsSource, ItemsPanel = new ItemsPanelTemplate(new FrameworkElementFactory(wrapItems ? typeof(WrapPanel) : typeof(StackPanel))) };
            list.ItemTemplate = new DataTemplate
            {
                VisualTree = new FrameworkElementFactory(typeof(ContentPresenter))
            };
            list.ItemTemplate.VisualTree.SetBinding(ContentPresenter.ContentProperty, new Binding { Converter = converter });
            return list;
        }
    }
}
