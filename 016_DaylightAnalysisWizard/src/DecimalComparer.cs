/*
 * Orders numeric strings for sorting by parsing each as a double, with "-" counting as zero, and
 * negates the result when descending order is requested.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

public class DecimalComparer : IComparer<string>
{
    private SortOrder order;
    public DecimalComparer()
    {
        this.order = SortOrder.Ascending;
    }
    public DecimalComparer(SortOrder order)
    {

        this.order = order;
    }
    public int Compare(string x, string y)
    {
        int result = 0;
        Double num1 = 0;
        Double num2 = 0;

        if (x != "-")
        {
            // A value that fails to parse makes the whole pair compare as equal.
            if (!Double.TryParse(x, out num1))
                return 0;
        }
        if (y != "-") 
        {
            if (!Double.TryParse(y, out num2))
                return 0;
        }


        if (num1 > num2)
        {
            result = 1;
        }
        else if (num1 == num2)
        {
            result = 0;
        }
        else if (num1 < num2)
        {
            result = -1;
        }
        // Descending flips the sign, so "2" against "5" gives -1, then 1.
        if (order == SortOrder.Descending)
        {
            result *= -1;
        }
        return result;
    }

}
