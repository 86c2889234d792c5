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
        /// <summary>The number format of a cell no one has formatted.</summary>
        public const string GeneralFormat = "General";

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
            var range = input as Range;
            if (range != null)
            {
                input = range.CellValue(range.Row, range.Column);
            }
            if (IsMissing(input))
            {
                return null;
            }
            var text = input as string;
            if (text == null && input is char)
            {
                text = input.ToString();
            }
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
            if (input is bool || input is DateTime)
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

        /// <summary>
        /// A value as a cell shows it. Number formats made only of 0 # . , and % are applied; any
        /// other format shows the number in general form.
        /// </summary>
        public static string ToDisplayText(object value, string numberFormat)
        {
            if (value == null)
            {
                return string.Empty;
            }
            if (value is bool)
            {
                return (bool)value ? "TRUE" : "FALSE";
            }
            if (value is DateTime)
            {
                var date = (DateTime)value;
                return date.TimeOfDay == TimeSpan.Zero ? date.ToString("yyyy/M/d", CultureInfo.InvariantCulture)
                    : date.ToString("yyyy/M/d H:mm", CultureInfo.InvariantCulture);
            }
            if (value is double)
            {
                var number = (double)value;
                if (numberFormat == TextFormat)
                {
                    return number.ToString(CultureInfo.CurrentCulture);
                }
                if (IsSimpleNumberFormat(numberFormat))
                {
                    return number.ToString(numberFormat, CultureInfo.CurrentCulture);
                }
                return number.ToString("G10", CultureInfo.CurrentCulture);
            }
            return value.ToString();
        }

        private static bool IsSimpleNumberFormat(string format)
        {
            if (string.IsNullOrEmpty(format) || format.IndexOfAny(new[] { '0', '#' }) < 0)
            {
                return false;
            }
            foreach (char ch in format)
            {
                if ("0#.,%".IndexOf(ch) < 0)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// The width a column needs for a text, in characters: wide (East Asian) characters count
        /// twice.
        /// </summary>
        public static double TextWidth(string text)
        {
            double width = 0;
            foreach (char ch in text)
            {
                width += ch >= 0x1100 ? 2 : 1;
            }
            return width;
        }

        /// <summary>A whole number from a caller's argument, which may be any number or numeric text.</summary>
        public static int ToInt(object value, string name)
        {
            try
            {
                return Convert.ToInt32(value, CultureInfo.InvariantCulture);
            }
            catch (Exception e) when (e is FormatException || e is InvalidCastException || e is OverflowException)
            {
                throw new ArgumentException(name + " must be a whole number.", name, e);
            }
        }

        /// <summary>True or false from a caller's argument, or the fallback when it is missing.</summary>
        public static bool ToBool(object value, bool fallback)
        {
            return IsMissing(value) ? fallback : Convert.ToBoolean(value, CultureInfo.InvariantCulture);
        }
    }
}
