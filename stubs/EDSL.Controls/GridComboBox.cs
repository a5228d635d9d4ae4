// Replacement for the maker's controls library (EDSL.Controls): GridComboBox, a property-grid editor that drops down a list of choices (subclasses fill DataList and read the pick).
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace EDSL.Controls
{
    public class GridComboBox : UITypeEditor
    {
        private IWindowsFormsEditorService service;
        private bool picked;

        /// <summary>The drop-down list shown under the grid row.</summary>
        protected ListBox ListBox { get; private set; }

        /// <summary>The choices; RetrieveDataList sets it.</summary>
        protected IEnumerable DataList { get; set; }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        /// <summary>Fills DataList with the choices for the property being edited.</summary>
        protected virtual void RetrieveDataList(ITypeDescriptorContext context) { }

        /// <summary>The value the pick in ListBox stands for.</summary>
        protected virtual object GetDataObjectSelected(ITypeDescriptorContext context)
        {
            return ListBox.SelectedItem;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            service = provider?.GetService(typeof(IWindowsFormsEditorService)) as IWindowsFormsEditorService;
            if (service == null) return value;
            FillList(context, value);
            picked = false;
            service.DropDownControl(ListBox);
            return picked && ListBox.SelectedIndex >= 0 ? GetDataObjectSelected(context) : value;
        }

        /// <summary>Builds ListBox from RetrieveDataList's choices with <paramref name="value"/> selected.</summary>
        protected void FillList(ITypeDescriptorContext context, object value)
        {
            ListBox = new ListBox { BorderStyle = BorderStyle.None, IntegralHeight = true };
            ListBox.Click += (s, e) => { picked = true; service?.CloseDropDown(); };
            ListBox.KeyDown += (s, e) =>
            {
                if (e.KeyCode == Keys.Enter) { picked = true; service?.CloseDropDown(); }
                else if (e.KeyCode == Keys.Escape) service?.CloseDropDown();
            };
            DataList = null;
            RetrieveDataList(context);
            if (DataList == null) return;
            foreach (var item in DataList)
            {
                int i = ListBox.Items.Add(item);
                if (value != null && (Equals(item, value) || item?.ToString() == value.ToString())) ListBox.SelectedIndex = i;
            }
            ListBox.Height = Math.Min(ListBox.ItemHeight * Math.Max(1, ListBox.Items.Count) + 4, 200);
        }
    }
}
