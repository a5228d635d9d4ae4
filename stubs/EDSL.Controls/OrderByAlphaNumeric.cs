// Replacement for the maker's controls library (EDSL.Controls): natural sort, runs of digits ordered by their value.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace EDSL.Controls
{
    public static class OrderByAlphaNumericExtension
    {
        public static IOrderedEnumerable<T> OrderByAlphaNumeric<T>(this IEnumerable<T> source, Func<T, string> keySelector)
        {
            var items = source.ToList();
            int pad = items.SelectMany(i => Regex.Matches(keySelector(i) ?? "", @"\d+").Cast<Match>())
                           .Select(m => m.Value.Length).DefaultIfEmpty(0).Max();
            return items.OrderBy(i => Regex.Replace(keySelector(i) ?? "", @"\d+", m => m.Value.PadLeft(pad, '0')), StringComparer.OrdinalIgnoreCase);
        }
    }
}
