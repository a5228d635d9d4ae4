// Replacement for the maker's controls library (EDSL.Controls): Tree.TreeColumn, one column of a TreeViewAdv with columns.
using System.ComponentModel;
using System.Windows.Forms;

namespace EDSL.Controls.Tree
{
    [ToolboxItem(false), DesignTimeVisible(false)]
    public class TreeColumn : Component
    {
        private int width = 50;
        private string header = "";
        private SortOrder sortOrder = SortOrder.None;
        private bool isVisible = true;

        public TreeColumn() { }

        public TreeColumn(string header, int width)
        {
            this.header = header;
            this.width = width;
        }

        internal TreeViewAdv Owner { get; set; }

        public string Header
        {
            get { return header; }
            set { header = value; Owner?.Invalidate(); }
        }

        public int Width
        {
            get { return width; }
            set
            {
                int w = value;
                if (MinColumnWidth > 0 && w < MinColumnWidth) w = MinColumnWidth;
                if (MaxColumnWidth > 0 && w > MaxColumnWidth) w = MaxColumnWidth;
                width = w;
                Owner?.OnLayoutChanged();
            }
        }

        public int MinColumnWidth { get; set; }
        public int MaxColumnWidth { get; set; }

        public SortOrder SortOrder
        {
            get { return sortOrder; }
            set { sortOrder = value; Owner?.Invalidate(); }
        }

        /// <summary>A click on the header raises the tree's ColumnClicked.</summary>
        public bool Sortable { get; set; }

        public string TooltipText { get; set; }

        public HorizontalAlignment TextAlign { get; set; }

        public bool IsVisible
        {
            get { return isVisible; }
            set { isVisible = value; Owner?.OnLayoutChanged(); }
        }

        public int Index { get { return Owner == null ? -1 : Owner.Columns.IndexOf(this); } }

        public override string ToString() { return Header; }
    }
}
