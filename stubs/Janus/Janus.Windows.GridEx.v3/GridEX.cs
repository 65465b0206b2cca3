// Stand-in for the Janus GridEX grid control (Janus.Windows.GridEx.v3.dll), which no registry serves.
// A plain DataGridView shows the rows of the bound table, in card view as in table view, with a record
// navigator below it that also holds the add and delete buttons where those are allowed (Mono's
// DataGridView loses track of bound rows when it shows a new row of its own). The columns come from
// the layout string where it names any (see Structure.cs), else from the bound table. Settings that
// only style the real grid are kept and not acted on.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace Janus.Windows.GridEX
{
    public class GridEX : UserControl, ISupportInitialize
    {
        internal readonly DataGridView grid = new DataGridView();
        readonly BindingNavigator navigator = new BindingNavigator(true);
        readonly BindingSource own = new BindingSource();
        internal BindingSource source;
        object dataSource;
        string dataMember;
        GridEXLayout layout;
        bool initializing, recordNavigator;
        InheritableBoolean allowEdit, allowAddNew, allowDelete;

        internal event EventHandler Bound;

        public event ColumnActionEventHandler CellEdited;
        public event ColumnActionEventHandler CellUpdated;
        public event ColumnActionEventHandler ColumnButtonClick;
        public event ColumnActionEventHandler LinkClicked;
        public event RowLoadEventHandler LoadingRow;
        public event RowLoadEventHandler FormattingRow;

        public GridEX()
        {
            grid.Dock = DockStyle.Fill;
            grid.BackgroundColor = System.Drawing.SystemColors.Window;
            grid.AutoGenerateColumns = false;
            grid.AllowUserToAddRows = false;
            navigator.Dock = DockStyle.Bottom;
            Controls.Add(grid);
            Controls.Add(navigator);
            grid.CellValueChanged += (s, e) => OnCellChanged(e.RowIndex, e.ColumnIndex);
            grid.CellContentClick += (s, e) => OnCellContentClick(e.RowIndex, e.ColumnIndex);
            grid.RowPrePaint += (s, e) => OnRowPrePaint(e.RowIndex);
            grid.CellFormatting += OnCellFormatting;
            grid.CellPainting += OnCellPainting;
            grid.MouseDown += (s, e) => OnMouseDown(e);
            grid.DoubleClick += (s, e) => OnDoubleClick(e);
            ApplyPermissions();
        }

        public object DataSource
        {
            get { return dataSource; }
            set
            {
                dataSource = value;
                Bind();
            }
        }

        public string DataMember
        {
            get { return dataMember; }
            set
            {
                dataMember = value;
                Bind();
            }
        }

        public GridEXLayout DesignTimeLayout
        {
            get { return layout; }
            set
            {
                layout = value;
                Tables.Clear();
                Bind();
            }
        }

        /// <summary>The root table first, then the child tables of its relations.</summary>
        public List<GridEXTable> Tables { get; } = new List<GridEXTable>();

        internal GridEXTable Root
        {
            get { return Tables.Count > 0 ? Tables[0] : null; }
        }

        public InheritableBoolean AllowEdit
        {
            get { return allowEdit; }
            set
            {
                allowEdit = value;
                ApplyPermissions();
            }
        }

        public InheritableBoolean AllowAddNew
        {
            get { return allowAddNew; }
            set
            {
                allowAddNew = value;
                ApplyPermissions();
            }
        }

        public InheritableBoolean AllowDelete
        {
            get { return allowDelete; }
            set
            {
                allowDelete = value;
                ApplyPermissions();
            }
        }

        public bool RecordNavigator
        {
            get { return recordNavigator; }
            set
            {
                recordNavigator = value;
                ApplyPermissions();
            }
        }

        public GridEXColumn CurrentColumn
        {
            get { return grid.CurrentCell == null ? null : ColumnOf(grid.CurrentCell.ColumnIndex); }
        }

        /// <summary>
        /// This stub always returns the root table, even when no row is current, while the real
        /// grid gives the table of the current row, which in a hierarchical view can be a child
        /// table.
        /// </summary>
        public GridEXTable CurrentTable
        {
            get { return Root; }
        }

        public bool AllowChildTableGroups { get; set; }
        public bool AutoEdit { get; set; }
        public new BorderStyle BorderStyle { get; set; }
        public GridEXFormatStyle CardCaptionFormatStyle { get; } = new GridEXFormatStyle();
        public GridEXFormatStyle CardColumnHeaderFormatStyle { get; } = new GridEXFormatStyle();
        public string CardCaptionPrefix { get; set; }
        public int CardSpacing { get; set; }
        public CardViewGridlines CardViewGridlines { get; set; }
        public int CardWidth { get; set; }
        public bool CenterSingleCard { get; set; }
        public GridEXControlStyle ControlStyle { get; } = new GridEXControlStyle();
        public bool ExpandableCards { get; set; }
        public InheritableBoolean ExpandableGroups { get; set; }
        public FilterMode FilterMode { get; set; }
        public FilterRowButtonStyle FilterRowButtonStyle { get; set; }
        public GridLines GridLines { get; set; }
        public bool GroupByBoxVisible { get; set; }
        public GroupRowVisualStyle GroupRowVisualStyle { get; set; }
        public NewRowPosition NewRowPosition { get; set; }
        public InheritableBoolean RowHeaders { get; set; }
        public string SettingsKey { get; set; }
        public bool UseCompatibleTextRendering { get; set; }
        public bool UseGroupRowSelector { get; set; }
        public View View { get; set; }
        public VisualStyle VisualStyle { get; set; }
        public GridEXWatermarkImage WatermarkImage { get; } = new GridEXWatermarkImage();

        public void BeginInit()
        {
            initializing = true;
        }

        public void EndInit()
        {
            initializing = false;
            Bind();
        }

        /// <summary>Builds the tables and columns from the bound table and its relations.</summary>
        public void RetrieveStructure()
        {
            Tables.Clear();
            DataTable table = BoundTable;
            if (table != null) AddTable(table);
            ShowColumns();
        }

        public void ClearStructure()
        {
            Tables.Clear();
            ShowColumns();
        }

        /// <summary>Reads a column of the current row; null when there is none.</summary>
        public object GetValue(string columnKey)
        {
            DataRowView row = source == null ? null : source.Current as DataRowView;
            return row == null ? null : row[columnKey];
        }

        public void SetValue(string columnKey, object value)
        {
            grid.EndEdit();
            ((DataRowView)source.Current)[columnKey] = value;
        }

        /// <summary>Commits the edit still open in the grid into the current row.</summary>
        public void UpdateData()
        {
            grid.EndEdit();
            if (source != null) source.EndEdit();
        }

        public void Delete()
        {
            if (source != null && source.Position >= 0) source.RemoveCurrent();
        }

        public void MoveLast()
        {
            if (source != null) source.MoveLast();
        }

        internal DataTable BoundTable
        {
            get
            {
                DataView view = source == null ? null : source.List as DataView;
                return view == null ? null : view.Table;
            }
        }

        internal static object ValueOf(object item, string key)
        {
            var row = item as DataRowView;
            return row != null && row.Row.Table.Columns.Contains(key) ? row[key] : null;
        }

        void Bind()
        {
            if (initializing) return;
            source = dataSource as BindingSource ?? own;
            if (source == own)
            {
                var set = dataSource as DataSet;
                own.DataSource = set == null ? dataSource
                    : dataMember != null && set.Tables.Contains(dataMember) ? set.Tables[dataMember] : null;
            }
            grid.DataSource = source;
            navigator.BindingSource = source;
            if (Root == null || Root.Columns.Count == 0)
            {
                GridEXTable fromLayout = layout == null ? null : layout.ReadRootTable();
                if (fromLayout == null)
                {
                    RetrieveStructure();
                }
                else
                {
                    Tables.Clear();
                    Tables.Add(fromLayout);
                }
            }
            if (Root != null && BoundTable != null) Root.Key = BoundTable.TableName;
            ShowColumns();
            if (Bound != null) Bound(this, EventArgs.Empty);
        }

        void AddTable(DataTable table)
        {
            var gridTable = new GridEXTable { Key = table.TableName };
            foreach (DataColumn column in table.Columns)
                gridTable.Columns.Add(new GridEXColumn(column.ColumnName, column.Caption));
            Tables.Add(gridTable);
            foreach (DataRelation relation in table.ChildRelations)
                if (relation.ChildTable != table) AddTable(relation.ChildTable);
        }

        void ShowColumns()
        {
            grid.Columns.Clear();
            if (Root == null) return;
            foreach (GridEXColumn column in Root.Columns)
            {
                DataGridViewColumn view = column.Button ? new DataGridViewButtonColumn()
                    : column.Link ? (DataGridViewColumn)new DataGridViewLinkColumn() : new DataGridViewTextBoxColumn();
                view.Name = view.DataPropertyName = column.Key;
                view.HeaderText = column.Caption;
                view.Visible = column.Visible;
                view.Width = column.Width;
                column.View = view;
                grid.Columns.Add(view);
            }
        }

        void ApplyPermissions()
        {
            bool add = allowAddNew == InheritableBoolean.True, delete = allowDelete == InheritableBoolean.True;
            grid.ReadOnly = allowEdit == InheritableBoolean.False;
            grid.AllowUserToDeleteRows = navigator.DeleteItem.Available = delete;
            navigator.AddNewItem.Available = add;
            navigator.Visible = recordNavigator || add || delete;
        }

        GridEXColumn ColumnOf(int index)
        {
            return index < 0 || Root == null ? null : Root.Columns.FirstOrDefault(c => c.View == grid.Columns[index]);
        }

        void OnCellChanged(int row, int column)
        {
            if (row < 0) return;
            var e = new ColumnActionEventArgs(ColumnOf(column));
            if (CellEdited != null) CellEdited(this, e);
            if (CellUpdated != null) CellUpdated(this, e);
        }

        void OnCellContentClick(int row, int column)
        {
            GridEXColumn gridColumn = ColumnOf(column);
            if (row < 0 || gridColumn == null) return;
            ColumnActionEventHandler handler = gridColumn.Button ? ColumnButtonClick : gridColumn.Link ? LinkClicked : null;
            if (handler != null) handler(this, new ColumnActionEventArgs(gridColumn));
        }

        // Each row that is drawn is handed to LoadingRow and FormattingRow; the cells' Text and Image
        // that they leave are what the row shows.
        void OnRowPrePaint(int index)
        {
            if (Root == null || (LoadingRow == null && FormattingRow == null)) return;
            DataGridViewRow view = grid.Rows[index];
            if (view.IsNewRow) return;
            var row = new GridEXRow(Root.Columns.Select(c => new GridEXCell(c, ValueOf(view.DataBoundItem, c.Key))).ToArray());
            if (LoadingRow != null) LoadingRow(this, new RowLoadEventArgs(row));
            if (FormattingRow != null) FormattingRow(this, new RowLoadEventArgs(row));
            view.Tag = row;
        }

        GridEXCell CellAt(int row, int column)
        {
            if (row < 0 || column < 0) return null;
            var gridRow = grid.Rows[row].Tag as GridEXRow;
            return gridRow != null && column < gridRow.Cells.Length ? gridRow.Cells[column] : null;
        }

        void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            GridEXCell cell = CellAt(e.RowIndex, e.ColumnIndex);
            if (cell == null) return;
            e.Value = cell.Text;
            e.FormattingApplied = true;
        }

        void OnCellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            GridEXCell cell = CellAt(e.RowIndex, e.ColumnIndex);
            if (cell == null || cell.Image == null) return;
            e.PaintBackground(e.CellBounds, true);
            e.Graphics.DrawImage(cell.Image, e.CellBounds.X + 2, e.CellBounds.Y + 2);
            e.Handled = true;
        }
    }
}
