namespace FacebookInfoBot.GUI.Convertor
{
    using System;
    using System.Data;
    using System.Globalization;
    using System.Windows.Data;
    using System.Windows.Media.Imaging;
    /// <summary>
    /// Class to convert string input types to image types.
    /// </summary>
    public class StringToImageConvertor : IValueConverter
    {
        /// <summary>
        /// Convert this instance.
        /// </summary>
        /// <returns>The convert.</returns>
        /// <param name="value">Value.</param>
        /// <param name="targetType">Target type.</param>
        /// <param name="parameter">Parameter.</param>
        /// <param name="culture">Culture.</param>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Only a DataRowView yields an image; any other bound value, including null, falls
            // through and returns null.
            if (value is DataRowView)
            {
                // get the orders entity from the row view.
                var row = value as DataRowView;
                if (row != null && row.DataView.Table.Columns.Contains("Type"))
                {
                    // The direct cast throws InvalidCastException when the cell holds DBNull or a
                    // non-string, so the column must hold text.
                    var type = (string)row["Type"];
                    // The match is exact and case-sensitive; any value other than "Send" or
                    // "Receive" yields null and no image is shown.
                    if (type == "Send")
                    {
                        // Pack URIs resolve against resources built into the application assembly,
                        // so the image must be compiled in as a Resource.
                        var uri = new Uri("pack://application:,,,/Resources/send.jpg");
                        var image = new BitmapImage(uri);
                        return image;
                    }
                    else if (type == "Receive")
                    {
                        var uri = new Uri("pack://application:,,,/Resources/Receive.jpg");
                        var image = new BitmapImage(uri);
                        return image;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Convert back.
        /// </summary>
        /// <returns>The back.</returns>
        /// <param name="value">Value.</param>
        /// <param name="targetType">Target type.</param>
        /// <param name="parameter">Parameter.</param>
        /// <param name="culture">Culture.</param>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The binding is one-way only; a two-way binding to this converter would throw here.
            throw new NotSupportedException();
        }
    }
}
