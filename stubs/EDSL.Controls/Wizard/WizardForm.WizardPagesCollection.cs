// Replacement for the maker's controls library (EDSL.Controls): Wizard.WizardForm.WizardPagesCollection, the wizard's pages in order.
using System.Collections.ObjectModel;

namespace EDSL.Controls.Wizard
{
    public partial class WizardForm
    {
        public class WizardPagesCollection : Collection<WizardPageBase>
        {
            private readonly WizardForm owner;

            internal WizardPagesCollection(WizardForm owner)
            {
                this.owner = owner;
            }

            public new WizardPageBase this[int index]
            {
                get { return base[index]; }
                set { base[index] = value; }
            }

            /// <summary>Adds a page at the place its Index names (at the end when that is out of range).</summary>
            public new void Add(WizardPageBase page)
            {
                int at = page.Index >= 0 && page.Index < Count ? page.Index : Count;
                Insert(at, page);
            }

            /// <summary>Adds the pages at the end, in the given order.</summary>
            public void AddRange(WizardPageBase[] pages)
            {
                foreach (var p in pages) Insert(Count, p);
            }

            protected override void InsertItem(int index, WizardPageBase item)
            {
                base.InsertItem(index, item);
                Renumber();
                owner.PageAdded(item);
            }

            protected override void RemoveItem(int index)
            {
                var page = this[index];
                base.RemoveItem(index);
                Renumber();
                owner.PageRemoved(page, index);
            }

            protected override void ClearItems()
            {
                while (Count > 0) RemoveItem(Count - 1);
            }

            private void Renumber()
            {
                for (int i = 0; i < Count; i++) this[i].Index = i;
            }
        }
    }
}
