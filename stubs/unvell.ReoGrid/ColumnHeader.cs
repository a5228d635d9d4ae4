// Replacement for ReoGrid: ColumnHeader, a column's title, width and visibility.
namespace unvell.ReoGrid
{
    public class ColumnHeader
    {
        internal ColumnHeader(int index) { Text = ColumnName(index); Width = 70; IsVisible = true; }

        public string Text { get; set; }
        /// <summary>
        /// Internal here, unlike ReoGrid, where callers set Width and IsVisible publicly.
        /// </summary>
        internal int Width;
        internal bool IsVisible;

        internal static string ColumnName(int index)
        {
            string s = "";
            for (int n = index + 1; n > 0; n = (n - 1) / 26) s = (char)('A' + (n - 1) % 26) + s;
            return s;
        }

        internal ColumnHeader Clone(int index)
        {
            return new ColumnHeader(index) { Text = Text, Width = Width, IsVisible = IsVisible };
        }
    }
}
