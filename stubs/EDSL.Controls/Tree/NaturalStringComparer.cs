// Replacement for the maker's controls library (EDSL.Controls): Tree.NaturalStringComparer, orders text with its numbers by value ("Zone 2" before "Zone 10").
using System;
using System.Collections;
using System.Collections.Generic;

namespace EDSL.Controls.Tree
{
    public class NaturalStringComparer : IComparer<string>, IComparer
    {
        public int Compare(string x, string y)
        {
            if (ReferenceEquals(x, y)) return 0;
            if (x == null) return -1;
            if (y == null) return 1;
            int i = 0, j = 0;
            while (i < x.Length && j < y.Length)
            {
                if (char.IsDigit(x[i]) && char.IsDigit(y[j]))
                {
                    int si = i, sj = j;
                    while (i < x.Length && char.IsDigit(x[i])) i++;
                    while (j < y.Length && char.IsDigit(y[j])) j++;
                    string a = x.Substring(si, i - si).TrimStart('0'), b = y.Substring(sj, j - sj).TrimStart('0');
                    if (a.Length != b.Length) return a.Length.CompareTo(b.Length);
                    int c = string.CompareOrdinal(a, b);
                    if (c != 0) return c;
                }
                else
                {
                    int si = i, sj = j;
                    while (i < x.Length && !char.IsDigit(x[i])) i++;
                    while (j < y.Length && !char.IsDigit(y[j])) j++;
                    int c = string.Compare(x.Substring(si, i - si), y.Substring(sj, j - sj), StringComparison.CurrentCultureIgnoreCase);
                    if (c != 0) return c;
                }
            }
            return (x.Length - i).CompareTo(y.Length - j);
        }

        int IComparer.Compare(object x, object y)
        {
            return Compare(x?.ToString(), y?.ToString());
        }
    }
}
