/*
 * Maps collections of CheckedListBoxItem to WPF Visibility values for bindings. The single-value
 * converter shows its element only when its bound collection has items. The multi-value converter
 * shows it when the first collection is non-empty and either the second or, if supplied, the third
 * holds exactly one item. Both are one-way: ConvertBack always throws. Any failure inside Convert,
 * including a bound value of another type, surfaces as InvalidOperationException.
 */
using System;
using System.Linq;
using System.Windows.Data;
using System.Collections.ObjectModel;

using System.Windows;
using System.ComponentModel;


/// <summary>
/// 
/// Convertor based on https://blogs.msdn.microsoft.com/dsplaisted/2010/02/03/multibinding-with-exceptions-a-little-gotcha-when-using-relativesource
/// 
/// </summary>

namespace TestPlanPlugin
{
    /// <summary>
    /// Collapses the bound element when the option collection holds no items,
    /// otherwise shows it
    /// </summary>
    public class NoOptionsToVisibleConverter : IValueConverter
    {

        public object Convert(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            try
            {
                // The value must be an ObservableCollection of CheckedListBoxItem; a null or
                // other-typed value fails here and is rethrown below with the value's text in the
                // message.
                int itemCount = ((ObservableCollection<CheckedListBoxItem>)value).ToList().Count;

                if (itemCount == 0)
                {
                    return Visibility.Collapsed;
                }
                else
                {
                    return Visibility.Visible;
                }
            }
            catch
            {
                throw new InvalidOperationException(String.Format("NoneSelectedToVisibleConverter failed on value {0}", value != null ? value.ToString() : "null"));
            }
        }

        public object ConvertBack(object value, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new InvalidOperationException("NoneSelectedToVisibleConverter does not support ConvertBack");
        }
    }


    
    public class MultiToVisibleConverter : IMultiValueConverter
    {

        public object Convert(object[] values, Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            try
            {
                // In the designer the bound collections may not exist, so the element is shown
                // without touching values.
                if (System.ComponentModel.DesignerProperties.GetIsInDesignMode(new DependencyObject()))
                {
                    return Visibility.Visible;
                }
                /*
                 * add targetParameters to all NPT templates and entry the same as rfOnDevice accepts only 1 targetSet 
                 * no longer need special case for targetParameters1 != null */
                bool targetParameters = true;

                // At least two values are required; fewer, or either one not such a collection,
                // throws and ends in the catch below.
                int targetParameters1 = ((ObservableCollection<CheckedListBoxItem>)values[0]).ToList().Count;
                int targetParameters2 = ((ObservableCollection<CheckedListBoxItem>)values[1]).ToList().Count;

                // Order of tests: a first count of 0 hides; otherwise a second count of exactly 1
                // shows; otherwise the optional third value decides. Example: counts 3, 2, 1 give
                // Visible through the third value, while counts 3, 2 with no third give Collapsed.
                if (targetParameters1 == 0)
                {
                    targetParameters = false;
                }
                else if (targetParameters2 == 1)
                {
                    targetParameters = true;
                }
                //SetPHYID
                else
                {
                    targetParameters = false;
                    if (values.Count() == 3)
                    {
                        int targetControlParameter = ((ObservableCollection<CheckedListBoxItem>)values[2]).ToList().Count;
                        if (targetControlParameter == 1) { targetParameters = true; }
                    }
                }
                
                if (targetParameters)
                {
                    return Visibility.Visible;
                }
                else
                {
                    return Visibility.Collapsed;
                }
            }
            catch
            {
                // The caught exception is not attached as the inner exception, so its detail does
                // not reach the caller.
                throw new InvalidOperationException(String.Format("MultiToVisibleConverter failed" ));
            }

        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new InvalidOperationException("MultiToVisibleConverter does not support ConvertBack");
        }
    }
}
