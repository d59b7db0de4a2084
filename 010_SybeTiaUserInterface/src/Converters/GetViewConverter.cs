/*
 * WPF value converters that turn a model object into a UI element by calling, through reflection,
 * a public method named GetView on it. The generic base holds the logic, and each empty subclass
 * closes it over one model type so XAML can name a concrete converter. A null value, a value of
 * another type or a type without such a method yields null. Any exception is logged through the UI
 * dispatcher and also yields null. The same file carries a boolean inverter used in both binding
 * directions.
 */
using SybeTia.CCLib;
using SybeTia.CCLib.Interface;
using SybeTia.CLib.Const;
using System;
using System.Windows.Data;

namespace SybeTia.UserInterface.Converters
{
    public class GetViewConverter<T> : IValueConverter where T : class
    {
        public object? Convert(object? value, Type targetType, object? parameter, System.Globalization.CultureInfo culture)
        {
            try
            {
                var response = value as T;
                if (response != null)
                {
                    // GetMethod looks up a public method by name alone, so several overloads named
                    // GetView raise AmbiguousMatchException, which the catch below logs.
                    var method = typeof(T).GetMethod("GetView");
                    if (method != null)
                    {
                        // Invoke with no arguments needs a parameterless GetView, or it throws
                        // TargetParameterCountException. The `as` cast turns any result that is
                        // not a UIElement into null.
                        return method.Invoke(response, null) as System.Windows.UIElement;
                    }
                }
                return null;
            }
            catch (Exception e)
            {
                // Logging is posted with InvokeAsync so the conversion does not wait for it. When
                // APPINSTANCE is null nothing is logged, but null is still returned.
                MCContext.APPINSTANCE?.USERINTERFACE.Dispatcher.InvokeAsync(async () => { return await MCContext.APPINSTANCE.CLIENT.Logger.RegisterNewLog($"Error in {typeof(T).Name} Converter: {e.ToString()}", "MCUI-VIEW-CONVERTER", LogCategory_e.Error); });
                return null;
            }
        }

        /// <summary>
        /// Returning null makes these converters usable only for one-way bindings.
        /// </summary>
        public object? ConvertBack(object? value, Type targetType, object? parameter, System.Globalization.CultureInfo culture)
        {
            return null;
        }
    }
    public class BlogToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.Blog>
    {
    }
    public class TrainingToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.Training>
    {
    }
    public class WebinarToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.Webinar>
    {
    }
    public class LicenseToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.License>
    {
    }
    public class IssueToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.Issue>
    {

    }
    public class SupportToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.SupportProduct>
    {
    }
    public class ToolToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.Tool>
    {
    }
    public class SolutionToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.Solution>
    {
    }
    public class InverseBooleanConverter : IValueConverter
    {
        /// <summary>
        /// A non-bool value maps back to false.
        /// </summary>
        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value is bool boolValue)
            {
                return !boolValue;
            }
            return false;
        }

        /// <summary>
        /// A non-bool value, such as null, maps to true.
        /// </summary>
        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            if (value is bool boolValue)
            {
                return !boolValue;
            }
            return true;
        }
    }
    public class NotListedProductToViewConverter : SybeTia.UserInterface.Converters.GetViewConverter<SybeTia.UserInterface.Models.NotListedProduct>
    {
        /// <summary>
        /// The class does not re-declare IValueConverter, so calls made through that interface
        /// reach the base Convert. This one runs only when called on the derived type, and both
        /// paths reach the same logic.
        /// </summary>
        public new object? Convert(object? value, Type targetType, object? parameter, System.Globalization.CultureInfo culture)
        {
            return base.Convert(value, targetType, parameter, culture);
        }
    }
}
