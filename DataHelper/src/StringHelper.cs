/*
 * Extension methods that format numbers, booleans and dates for display and clean strings for HTML
 * or file names. Each works alone; the nullable date overload hands off to the non-nullable one
 * through ConvertType.To.
 */
using System;
using System.Text.RegularExpressions;

namespace DataHelper
{
    public static class StringHelper
    {
        /// <summary>
        /// Checks the last two digits first, so 11 to 13, 111 and 212 all get th; 112 gives 112th
        /// and 22 gives 22nd. Negative input leaves negative remainders, so -1 gives -1th.
        /// </summary>
        public static string AddOrdinal(this int num)
        {
            int mod = num % 100; // remainder
            switch (mod)
            {
                case 11:
                case 12:
                case 13:
                    return (num.ToString() + "th"); // take care of teens first
            }


            switch (num % 10)
            {
                case 1:
                    return (num.ToString() + "st");
                case 2:
                    return (num.ToString() + "nd");
                case 3:
                    return (num.ToString() + "rd");
                default:
                    return (num.ToString() + "th");
            }
        }

        public static string HtmlLineBreaks(this string s)
        {
            if (string.IsNullOrEmpty(s)) return string.Empty;
            s = s.Replace("\t", "&emsp;"); // tab
            // Only the platform newline sequence is replaced, so on Windows a lone \n is kept.
            return s.Replace(Environment.NewLine, "<br />");
        }

        public static string[] SplitByComma(this string s)
        {
            return s.Split(',');
        }
        public static string BoolToYesNo(this bool value)
        {
            if (!value)
                return "No";

            return "Yes";
        }


        public static string ToValidFileName(this string s)
        {
            // Remove all special characters that are unsafe in a file name
            string pattern = "[^A-Za-z0-9_\\- ]"; // This means everything that is not alphanumeric, hyphen, underscore or space
            // "My File (v2).txt" loses its brackets and dot to give "My File v2txt", then
            // "my-file-v2txt". "a - b" becomes "a---b" and then "a-b"; the single Replace pass
            // leaves four hyphens as two.
            string cleanedString = Regex.Replace(s, pattern, string.Empty);

            // Replace spaces with hyphens
            cleanedString = cleanedString.Trim().Replace(" ", "-");

            // Triple hyphens not allowed
            cleanedString = cleanedString.Trim().Replace("---", "-");

            return cleanedString.ToLower();
        }

        public static string ToDateTimeString(this DateTime value)
        {
            // Lowercases the AM/PM marker, so 14:07 prints as 2:07 pm; the separators and the
            // marker follow the current culture.
            return value.ToString("M/d/yyyy h:mm tt").ToLower();
        }

        public static string ToDateTimeString(this DateTime? value)
        {
            return ConvertType.To<DateTime>(value).ToDateTimeString();
        }
    }
}
