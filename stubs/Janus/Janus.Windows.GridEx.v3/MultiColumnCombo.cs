// Stand-in for the Janus multi-column combo (Janus.Windows.GridEx.v3.dll), which no registry serves.
// Its DropDownList is a grid that holds the binding, the columns of the layout and the selected row;
// the combo box lists that grid's rows by DisplayMember and selects its current row.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Janus.Windows.GridEX.EditControls
{
    public class MultiColumnCombo : ComboBox, ISupportInitialize
    {
        public MultiColumnCombo()
        {
            DropDownList.Bound += (s, e) =>
            {
                DataSource = null;
                DisplayMember = DropDownList.DisplayMember;
                ValueMember = DropDownList.ValueMember;
                DataSource = DropDownList.source;
            };
        }

        public MultiColumnComboDropDown DropDownList { get; } = new MultiColumnComboDropDown();

        public GridEXLayout DesignTimeLayout
        {
            get { return DropDownList.DesignTimeLayout; }
            set { DropDownList.DesignTimeLayout = value; }
        }

        public ComboStyle ComboStyle { get; set; }

        public object Value
        {
            get { return SelectedValue; }
        }

        public event EventHandler ValueChanged;

        protected override void OnSelectedValueChanged(EventArgs e)
        {
            base.OnSelectedValueChanged(e);
            // Mono tells of the new value before it moves the list's current row; the row is moved
            // first here, so that GetValue reads the selected row.
            if (DropDownList.source != null && SelectedIndex >= 0) DropDownList.source.Position = SelectedIndex;
            if (ValueChanged != null) ValueChanged(this, e);
        }

        public void BeginInit()
        {
            DropDownList.BeginInit();
        }

        public void EndInit()
        {
            DropDownList.EndInit();
        }
    }

    public class MultiColumnComboDropDown : GridEX
    {
        public string ValueMember { get; set; }

        public string DisplayMember { get; set; }

        public GridEXColumnCollection Columns
        {
            get { return Root == null ? null : Root.Columns; }
        }
    }
}
