using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using EDSL.Controls.Tree;
using EDSL.Controls.Tree.NodeControls;
using Xunit;

namespace EDSL.Controls.Tests
{
    /// <summary>A row the way the callers write theirs: a Node subclass whose properties the columns bind to.</summary>
    public class ZoneRow : Node
    {
        public ZoneRow(string name) : base(name) { Name = name; }
        public string Name { get; set; }
        public double Area { get; set; }
        public bool Lighted { get; set; }
    }

    /// <summary>Lets a test press the mouse where a user would.</summary>
    public class ClickableTree : TreeViewAdv
    {
        public void Click(Point p)
        {
            var e = new MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0);
            OnMouseDown(e);
            OnMouseUp(e);
        }
    }

    public class TreeTests
    {
        /// <summary>The callers' designer set-up: columns, node controls bound by DataPropertyName.</summary>
        private static (ClickableTree tree, TreeModel model, NodeTextBox name, NodeDecimalTextBox area, NodeCheckBox lit) MakeTree()
        {
            var tree = new ClickableTree { Size = new Size(400, 200), UseColumns = true, SelectionMode = TreeSelectionMode.MultiSameParent };
            var colName = new TreeColumn { Header = "Name", Width = 150 };
            var colArea = new TreeColumn { Header = "Area", Width = 100 };
            var colLit = new TreeColumn { Header = "Lit", Width = 50 };
            tree.Columns.AddRange(new[] { colName, colArea, colLit });
            var name = new NodeTextBox { DataPropertyName = "Name", EditOnClick = true, ParentColumn = colName };
            var area = new NodeDecimalTextBox { DataPropertyName = "Area", ParentColumn = colArea };
            var lit = new NodeCheckBox { DataPropertyName = "Lighted", ParentColumn = colLit };
            tree.NodeControls.Add(name);
            tree.NodeControls.Add(area);
            tree.NodeControls.Add(lit);
            var model = new TreeModel();
            tree.Model = model;
            tree.CreateControl();
            return (tree, model, name, area, lit);
        }

        [Fact]
        public void ModelChangesShowAsRowsAndColumnsReadTheBoundProperties()
        {
            var (tree, model, name, area, _) = MakeTree();
            var floor = new Node("Ground floor");
            model.Nodes.Add(floor);
            var office = new ZoneRow("Office") { Area = 12.5 };
            floor.Nodes.Add(office);
            floor.Nodes.Add(new ZoneRow("Store"));

            Assert.Equal(new[] { "Ground floor", "Office", "Store" }, tree.AllNodes.Select(n => n.Tag.ToString()).ToArray());
            var row = tree.FindNodeByTag(office);
            Assert.Equal("Office", name.GetLabel(row));
            Assert.Equal(12.5.ToString(), area.GetLabel(row));
            Assert.Same(row, tree.FindNode(model.GetPath(office)));

            floor.Nodes.Remove(office);
            Assert.Null(tree.FindNodeByTag(office));
            Assert.Equal(2, tree.AllNodes.Count());
        }

        [Fact]
        public void EditingInPlaceWritesTheTypedValueBackAndEscapeKeepsTheOld()
        {
            var (tree, model, name, area, _) = MakeTree();
            var office = new ZoneRow("Office") { Area = 1 };
            model.Nodes.Add(office);
            var row = tree.FindNodeByTag(office);

            area.BeginEdit(row);
            var editor = tree.Controls.OfType<TextBox>().Single();
            editor.Text = 42.25.ToString();
            area.EndEdit(true);
            Assert.Equal(42.25, office.Area);
            Assert.Empty(tree.Controls.OfType<TextBox>());

            area.BeginEdit(row);
            tree.Controls.OfType<TextBox>().Single().Text = "7";
            area.EndEdit(false);
            Assert.Equal(42.25, office.Area);

            // a value the property cannot take leaves it as it was
            area.BeginEdit(row);
            tree.Controls.OfType<TextBox>().Single().Text = "abc";
            area.EndEdit(true);
            Assert.Equal(42.25, office.Area);
        }

        [Fact]
        public void ClicksSelectRowsToggleCheckBoxesAndOpenEditorsWhereEnabled()
        {
            var (tree, model, name, _, lit) = MakeTree();
            var a = new ZoneRow("A");
            var b = new ZoneRow("B");
            model.Nodes.Add(a);
            model.Nodes.Add(b);
            int selectionChanges = 0;
            tree.SelectionChanged += (s, e) => selectionChanges++;

            // row 0 sits under the 20-pixel header; the check box column starts at x = 250
            tree.Click(new Point(260, 20 + 8));
            Assert.True(a.Lighted);
            Assert.Same(a, tree.SelectedNode.Tag);
            Assert.True(selectionChanges > 0);

            lit.EditEnabled = false;
            tree.Click(new Point(260, 20 + 8));
            Assert.True(a.Lighted);

            // the name column edits on one click (EditOnClick)
            tree.Click(new Point(60, 20 + 16 + 8));
            Assert.Same(b, tree.SelectedNode.Tag);
            Assert.Single(tree.Controls.OfType<TextBox>());
            name.EndEdit(false);
        }

        [Fact]
        public void MultiSameParentSelectionKeepsToOneParent()
        {
            var (tree, model, _, _, _) = MakeTree();
            var f1 = new Node("F1");
            var f2 = new Node("F2");
            model.Nodes.Add(f1);
            model.Nodes.Add(f2);
            var z1 = new ZoneRow("Z1");
            var z2 = new ZoneRow("Z2");
            var z3 = new ZoneRow("Z3");
            f1.Nodes.Add(z1);
            f1.Nodes.Add(z2);
            f2.Nodes.Add(z3);

            tree.FindNodeByTag(z1).IsSelected = true;
            tree.FindNodeByTag(z2).IsSelected = true;
            Assert.Equal(2, tree.SelectedNodes.Count);
            tree.FindNodeByTag(z3).IsSelected = true;
            Assert.Equal(new object[] { z3 }, tree.SelectedNodes.Select(n => n.Tag).ToArray());

            // removing a selected node from the model drops it from the selection
            f2.Nodes.Remove(z3);
            Assert.Empty(tree.SelectedNodes);
        }

        [Fact]
        public void NaturalComparerOrdersNumbersByValue()
        {
            var names = new[] { "Zone 10", "zone 2", "Zone 1a", "Zone 1" };
            Assert.Equal(new[] { "Zone 1", "Zone 1a", "zone 2", "Zone 10" }, names.OrderBy(n => n, new NaturalStringComparer()).ToArray());
        }
    }
}
