// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// How values written to cells are stored, and how stored values read back.

using System;
using System.Globalization;
using System.Reflection;

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>Conversions between what callers write to cells and what cells hold.</summary>
    internal static class CellValues
    {
        /// <summary>The number format that keeps whatever is written as text.</summary>
        public const string TextFormat = "@";

        /// <summary>True for the values callers pass to mean "no argument".</summary>
        public static bool IsMissing(object value)
        {
            return value == null || value is Missing || value is DBNull;
        }

        /// <summary>
        /// Turns a written value into cell content; null empties the cell. Numbers of any type
        /// become doubles. Text that reads as a number becomes that number, unless the cell has
        /// the text format "@". Empty text empties the cell.
        /// </summary>
        public static object ToContent(object input, string numberFormat)
        {
            if (IsMissing(input))
            {
                return null;
            }
            var text = input as string;
            if (text != null)
            {
                double number;
                if (text.Length == 0)
                {
                    return null;
                }
                if (numberFormat != TextFormat && HasDigit(text) && double.TryParse(text, NumberStyles.Float, CultureInfo.CurrentCulture, out number))
                {
                    return number;
                }
                return text;
            }
            if (input is DateTime)
            {
                return input;
            }
            if (input is IConvertible && IsNumber(((IConvertible)input).GetTypeCode()))
            {
                return Convert.ToDouble(input, CultureInfo.InvariantCulture);
            }
            return input.ToString();
        }

        private static bool HasDigit(string text)
        {
            foreach (char ch in text)
            {
                if (ch >= '0' && ch <= '9')
                {
                    return true;
                }
            }
            return false;
        }

        private static bool IsNumber(TypeCode code)
        {
            return code >= TypeCode.SByte && code <= TypeCode.Decimal;
        }

        /// <summary>A value as a cell shows it: dates as year/month/day, numbers in general form.</summary>
        public static string ToDisplayText(object value)
        {
            if (value == null)
            {
                return string.Empty;
            }
            if (value is DateTime)
            {
                var date = (DateTime)value;
                return date.TimeOfDay == TimeSpan.Zero ? date.ToString("yyyy/M/d", CultureInfo.InvariantCulture)
                    : date.ToString("yyyy/M/d H:mm", CultureInfo.InvariantCulture);
            }
            if (value is double)
            {
                return ((double)value).ToString("G10", CultureInfo.CurrentCulture);
            }
            return value.ToString();
        }
    }
}
