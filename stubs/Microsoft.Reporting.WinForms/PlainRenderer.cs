// Stand-in for the report viewer: turns parameters and data sources into text lines, and lines into a minimal PDF.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace Microsoft.Reporting.WinForms
{
    internal static class PlainRenderer
    {
        /// <summary>The rows of a data source value: a list, a table (through IListSource) or one object.</summary>
        internal static IList Rows(object value)
        {
            if (value == null) return new object[0];
            IListSource ls = value as IListSource;
            if (ls != null) return ls.GetList();
            IList list = value as IList;
            if (list != null) return list;
            IEnumerable en = value as IEnumerable;
            if (en != null && !(value is string)) return en.Cast<object>().ToList();
            return new[] { value };
        }

        internal static PropertyDescriptorCollection Columns(IList rows)
        {
            ITypedList typed = rows as ITypedList;
            if (typed != null) return typed.GetItemProperties(null);
            foreach (object row in rows)
                if (row != null) return TypeDescriptor.GetProperties(row);
            return new PropertyDescriptorCollection(new PropertyDescriptor[0]);
        }

        internal static string Cell(object value)
        {
            if (value == null || value is DBNull) return "";
            IFormattable f = value as IFormattable;
            return f != null ? f.ToString(null, CultureInfo.InvariantCulture) : value.ToString();
        }

        internal static string Join(IEnumerable<string> cells, string separator)
        {
            if (separator != ",") return string.Join(separator, cells);
            return string.Join(",", cells.Select(c => c.IndexOfAny(new[] { ',', '"', '\r', '\n' }) >= 0 ? "\"" + c.Replace("\"", "\"\"") + "\"" : c));
        }

        /// <summary>
        /// Unlike the report viewer, which lays out the report definition, this output holds only
        /// the title, the parameters and each source's rows as property values; the definition's
        /// layout is never read.
        /// </summary>
        internal static List<string> ToLines(string title, IEnumerable<ReportParameter> parameters, IEnumerable<ReportDataSource> sources, string separator)
        {
            List<string> lines = new List<string>();
            if (!string.IsNullOrEmpty(title)) lines.Add(title);
            foreach (ReportParameter p in parameters)
                lines.Add(Join(new[] { p.Name, string.Join("; ", p.Values.Cast<string>()) }, separator));
            foreach (ReportDataSource ds in sources)
            {
                lines.Add("");
                lines.Add("[" + ds.Name + "]");
                IList rows = Rows(ds.Value);
                PropertyDescriptorCollection cols = Columns(rows);
                lines.Add(Join(cols.Cast<PropertyDescriptor>().Select(c => c.Name), separator));
                foreach (object row in rows)
                    lines.Add(Join(cols.Cast<PropertyDescriptor>().Select(c => Cell(SafeValue(c, row))), separator));
            }
            return lines;
        }

        internal static object SafeValue(PropertyDescriptor c, object row)
        {
            try { return c.GetValue(row); }
            catch (Exception ex) { return "#" + ex.GetBaseException().Message; }
        }

        /// <summary>A minimal PDF: Courier text, 60 lines a page.</summary>
        internal static byte[] ToPdf(IList<string> lines)
        {
            const int perPage = 60;
            List<List<string>> pages = new List<List<string>>();
            for (int i = 0; i < Math.Max(1, lines.Count); i += perPage)
                pages.Add(lines.Skip(i).Take(perPage).ToList());

            List<string> objects = new List<string>();
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>");
            string kids = string.Join(" ", Enumerable.Range(0, pages.Count).Select(i => (4 + 2 * i) + " 0 R"));
            objects.Add("<< /Type /Pages /Kids [" + kids + "] /Count " + pages.Count + " >>");
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>");
            foreach (List<string> page in pages)
            {
                int contentNo = objects.Count + 2;
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + contentNo + " 0 R >>");
                StringBuilder sb = new StringBuilder("BT /F1 8 Tf 36 806 Td 12 TL\n");
                foreach (string line in page) sb.Append('(').Append(Escape(line)).Append(") '\n");
                sb.Append("ET");
                objects.Add("<< /Length " + sb.Length + " >>\nstream\n" + sb + "\nendstream");
            }

            MemoryStream ms = new MemoryStream();
            Encoding enc = Encoding.ASCII;
            Action<string> write = s => { byte[] b = enc.GetBytes(s); ms.Write(b, 0, b.Length); };
            write("%PDF-1.4\n");
            List<long> offsets = new List<long>();
            for (int i = 0; i < objects.Count; i++)
            {
                offsets.Add(ms.Position);
                write((i + 1) + " 0 obj\n" + objects[i] + "\nendobj\n");
            }
            long xref = ms.Position;
            write("xref\n0 " + (objects.Count + 1) + "\n0000000000 65535 f \n");
            foreach (long o in offsets) write(o.ToString("0000000000") + " 00000 n \n");
            write("trailer\n<< /Size " + (objects.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
            return ms.ToArray();
        }

        private static string Escape(string s)
        {
            StringBuilder sb = new StringBuilder();
            foreach (char c in s ?? "")
            {
                if (c == '(' || c == ')' || c == '\\') sb.Append('\\').Append(c);
                else if (c >= 160 && c <= 255) sb.Append('\\').Append(Convert.ToString(c, 8)); // Latin-1 is WinAnsi's code here
                else if (c < 32 || c > 126) sb.Append(c == '\t' ? ' ' : '?');
                else sb.Append(c);
            }
            return sb.ToString();
        }
    }
}
