/*
 * Converts loosely typed values to numbers, and converts between integers and Chinese numerals.
 * For int to Chinese, the number is split into groups of four digits (亿, 万, units), and Section
 * spells each group. ChineseToNumber goes the other way in one pass, with running totals per unit.
 */
using System;
using System.Globalization;
using System.Text;

namespace JalneVel
{
    public class BKMath
    {
        private const string Digits = "零一二三四五六七八九";

        /// <summary>The number in value (text or any number), rounded as CInt rounds; 0 for anything else or out of range.</summary>
        public static int Str2Int(object value)
        {
            var d = Str2D(value);
            // The range check comes before the cast so large values give 0 and do not overflow.
            // Math.Round rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
            return d >= int.MinValue && d <= int.MaxValue ? (int)Math.Round(d) : 0;
        }

        /// <summary>The number in value (text with "." as decimal point, or any number); 0 for anything else.</summary>
        public static double Str2D(object value)
        {
            double d;
            // The value is written and read back in the invariant culture, so the double 1.5
            // becomes "1.5" and parses again in any locale.
            var text = Convert.ToString(value, CultureInfo.InvariantCulture) ?? string.Empty;
            return double.TryParse(text.Trim(), NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.InvariantCulture, out d)
                && !double.IsNaN(d) && !double.IsInfinity(d) ? d : 0;
        }

        /// <summary>Chinese numerals for n: 10086 → 一万零八十六, 15 → 十五, -3 → 负三.</summary>
        public static string NumberToChinese(int n)
        {
            if (n == 0)
                return "零";
            // This works in long because Math.Abs of int.MinValue would overflow an int.
            long rest = Math.Abs((long)n);
            var text = new StringBuilder();
            var units = new[] { "亿", "万", "" };
            var zero = false;
            for (var i = 0; i < 3; i++)
            {
                var size = (long)Math.Pow(10000, 2 - i);
                var section = (int)(rest / size);
                rest %= size;
                if (section == 0)
                {
                    zero = text.Length > 0;
                    continue;
                }
                // A 零 goes between groups when a whole group was zero or the current one has fewer
                // than four digits. For example, 10086 gives 一万, then 86 (< 1000) adds 零, giving
                // 一万零八十六.
                if (text.Length > 0 && (zero || section < 1000))
                    text.Append('零');
                zero = false;
                text.Append(Section(section)).Append(units[i]);
            }
            var result = text.ToString();
            // A leading 一十 is shortened, so 15 gives 十五 and 150000 gives 十五万.
            if (result.StartsWith("一十"))
                result = result.Substring(1);
            return (n < 0 ? "负" : string.Empty) + result;
        }

        private static string Section(int section)
        {
            var text = new StringBuilder();
            var zero = false;
            for (int size = 1000, u = 0; size > 0; size /= 10, u++)
            {
                var d = section / size % 10;
                if (d == 0)
                {
                    zero = text.Length > 0;
                    continue;
                }
                if (zero)
                    text.Append('零');
                zero = false;
                text.Append(Digits[d]);
                if (u < 3)
                    text.Append("千百十"[u]);
            }
            return text.ToString();
        }

        /// <summary>
        /// The number that Chinese numerals (also 两, 〇, Arabic digits) write: 一万零八十六 → 10086, 二〇二四 → 2024.
        /// Other characters are passed over; no numeral or a number beyond Integer gives 0.
        /// </summary>
        public static int ChineseToNumber(string text)
        {
            long yi = 0, wan = 0, section = 0, num = 0;
            foreach (var c in text ?? string.Empty)
            {
                // Digits.IndexOf gives -1 for characters that are not numerals. Digits accumulate
                // positionally, so 二〇二四 builds 2024.
                var d = c == '两' ? 2 : c == '〇' ? 0 : char.IsDigit(c) && c < 128 ? c - '0' : Digits.IndexOf(c);
                var unit = "十百千".IndexOf(c);
                if (d >= 0)
                    num = num * 10 + d;
                else if (unit >= 0)
                {
                    // A bare unit counts as one of it, so 十五 is 10 plus 5, which gives 15.
                    section += (num == 0 ? 1 : num) * (long)Math.Pow(10, unit + 1);
                    num = 0;
                }
                else if (c == '万')
                {
                    wan += (section + num) * 10000;
                    section = num = 0;
                }
                else if (c == '亿')
                {
                    // 亿 multiplies everything read so far, including any 万 part.
                    yi = (yi + wan + section + num) * 100000000;
                    wan = section = num = 0;
                }
                // The cap allows 2147483648 so that int.MinValue can still be negated. The final
                // range check then rejects it when the sign is positive.
                if (yi + wan + section + num > 2147483648L)
                    return 0;
            }
            var total = (yi + wan + section + num) * (text != null && text.TrimStart().StartsWith("负") ? -1 : 1);
            return total >= int.MinValue && total <= int.MaxValue ? (int)total : 0;
        }
    }
}
