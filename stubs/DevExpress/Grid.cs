// Stand-in for the DevExpress WinForms controls (DevExpress.XtraGrid, .Columns, .Views.Base, .Views.Grid):
// the grid is a Windows Forms DataGridView showing its DataSource's rows through the GridView's columns.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;

namespace DevExpress.XtraGrid
{
    public class GridControl : DataGridView
    {
        private BaseView mainView;

        public GridControl()
        {
            AutoGenerateColumns = false;
            // All cells are read-only here except check box cells, which OnCellClick toggles
            // itself. A DevExpress grid edits cells in place unless the view's
            // OptionsBehavior.Editable or the column's AllowEdit is turned off.
            ReadOnly = true;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToResizeRows = false;
            MultiSelect = false;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            BackgroundColor = SystemColors.Window;
            RowHeadersWidth = 24;
            ViewCollection = new List<BaseView>();
            RepositoryItems = new RepositoryItemCollection();
        }

        public BaseView MainView
        {
            get { return mainView; }
            set
            {
                mainView = value;
                if (value != null && value.GridControl != this) value.GridControl = this;
                RebuildColumns();
            }
        }

        public List<BaseView> ViewCollection { get; private set; }
        public RepositoryItemCollection RepositoryItems { get; private set; }

        /// <summary>Reads the rows again from the data source, so that changed values show.</summary>
        public void RefreshDataSource()
        {
            BindingSource bs = DataSource as BindingSource;
            if (bs != null) bs.ResetBindings(false);
            else if (DataSource != null && BindingContext != null) ((CurrencyManager)BindingContext[DataSource, DataMember]).Refresh();
            Invalidate();
        }

        internal IList DataList
        {
            get { return DataSource == null ? null : ListBindingHelper.GetList(DataSource, DataMember) as IList; }
        }

        internal void RebuildColumns()
        {
            GridView view = mainView as GridView;
            if (view == null) return;
            Columns.Clear();
            foreach (GridColumn c in view.Columns.Where(c => c.Visible).OrderBy(c => c.VisibleIndex))
            {
                DataGridViewColumn col = c.ColumnEdit is RepositoryItemCheckEdit
                    ? (DataGridViewColumn)new DataGridViewCheckBoxColumn() : new DataGridViewTextBoxColumn();
                col.DataPropertyName = c.FieldName;
                col.HeaderText = c.Caption;
                col.Name = c.Name;
                col.MinimumWidth = Math.Max(2, c.MinWidth);
                col.Width = Math.Max(col.MinimumWidth, c.Width);
                col.SortMode = c.OptionsColumn.AllowSort == DefaultBoolean.False ? DataGridViewColumnSortMode.NotSortable : DataGridViewColumnSortMode.Automatic;
                col.Tag = c;
                Columns.Add(col);
            }
            bool even = view.OptionsView.EnableAppearanceEvenRow && view.Appearance.EvenRow.Options.UseBackColor;
            AlternatingRowsDefaultCellStyle.BackColor = even ? view.Appearance.EvenRow.BackColor : Color.Empty;
        }

        protected override void OnCurrentCellChanged(EventArgs e)
        {
            base.OnCurrentCellChanged(e);
            // The focused row is the current row of the BindingSource the grid shows.
            BindingSource bs = DataSource as BindingSource;
            int row = CurrentCellAddress.Y;
            if (bs != null && row >= 0 && row < bs.Count && bs.Position != row) bs.Position = row;
        }

        protected override void OnCellMouseDown(DataGridViewCellMouseEventArgs e)
        {
            // A right click focuses the row first, so that the context menu acts on it.
            if (e.Button == MouseButtons.Right && e.RowIndex >= 0 && e.ColumnIndex >= 0) CurrentCell = FocusCell(e.ColumnIndex, e.RowIndex);
            base.OnCellMouseDown(e);
            if (e.Button == MouseButtons.Left && e.RowIndex >= 0 && e.ColumnIndex >= 0 && CurrentCell != null && CurrentCell.ColumnIndex == e.ColumnIndex)
                CurrentCell = FocusCell(e.ColumnIndex, e.RowIndex);
        }

        /// <summary>A click on a column that takes no focus focuses its row in the first column that does.</summary>
        private DataGridViewCell FocusCell(int column, int row)
        {
            GridColumn gc = Columns[column].Tag as GridColumn;
            if (gc != null && !gc.OptionsColumn.AllowFocus)
            {
                DataGridViewColumn focusable = Columns.Cast<DataGridViewColumn>().FirstOrDefault(c => !(c.Tag is GridColumn) || ((GridColumn)c.Tag).OptionsColumn.AllowFocus);
                if (focusable != null) column = focusable.Index;
            }
            return this[column, row];
        }

        protected override void OnCellClick(DataGridViewCellEventArgs e)
        {
            base.OnCellClick(e);
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
            GridColumn gc = Columns[e.ColumnIndex].Tag as GridColumn;
            GridView view = mainView as GridView;
            IList list = DataList;
            if (gc == null || view == null || list == null || e.RowIndex >= list.Count) return;
            if (!(gc.ColumnEdit is RepositoryItemCheckEdit) || !gc.OptionsColumn.AllowEdit) return;
            // A check box cell toggles: CellValueChanging is raised before the new value is kept.
            object item = list[e.RowIndex];
            PropertyDescriptor pd = ListBindingHelper.GetListItemProperties(list)[gc.FieldName];
            if (pd == null) return;
            object old = pd.GetValue(item);
            bool value = !(old is bool && (bool)old);
            // The arguments carry no row, column or new value in this stub. In DevExpress,
            // CellValueChangedEventArgs gives RowHandle, Column and Value.
            view.RaiseCellValueChanging(new CellValueChangedEventArgs());
            pd.SetValue(item, value);
            InvalidateRow(e.RowIndex);
        }

        private BindingSource boundSource;
        private string boundShape;

        protected override void OnDataSourceChanged(EventArgs e)
        {
            base.OnDataSourceChanged(e);
            BindingSource bs = DataSource as BindingSource;
            if (bs == null || bs == boundSource) return;
            if (boundSource != null) boundSource.ListChanged -= BoundSourceListChanged;
            boundSource = bs;
            boundShape = Shape(bs);
            bs.ListChanged += BoundSourceListChanged;
        }

        // Mono's DataGridView ties its columns to the list's fields only when its DataSource is set, so
        // when the BindingSource gets a list of other fields (a DataTable where there was none) it binds again.
        private void BoundSourceListChanged(object sender, ListChangedEventArgs e)
        {
            string shape = Shape(boundSource);
            if (e.ListChangedType != ListChangedType.Reset || shape == boundShape) return;
            boundShape = shape;
            DataSource = null;
            DataSource = boundSource;
        }

        private static string Shape(BindingSource bs)
        {
            return string.Join(",", bs.GetItemProperties(null).Cast<PropertyDescriptor>().Select(p => p.Name));
        }
    }
}

namespace DevExpress.XtraGrid.Columns
{
    public class OptionsColumn
    {
        private DefaultBoolean allowSort;
        private bool allowEdit = true, allowFocus = true;
        internal Action Changed;
        public DefaultBoolean AllowSort { get { return allowSort; } set { allowSort = value; Changed?.Invoke(); } }
        public bool AllowEdit { get { return allowEdit; } set { allowEdit = value; Changed?.Invoke(); } }
        public bool AllowFocus { get { return allowFocus; } set { allowFocus = value; Changed?.Invoke(); } }
    }

    public class GridColumn : Component
    {
        private string caption = "", fieldName = "", name = "";
        private int width = 75, minWidth = 20, visibleIndex = -1;
        private bool visible;
        private RepositoryItem columnEdit;

        public GridColumn()
        {
            OptionsColumn = new OptionsColumn();
            OptionsColumn.Changed = Changed;
        }

        internal GridView View { get; set; }

        private void Changed()
        {
            if (View != null) View.OnLayoutChanged();
        }

        public OptionsColumn OptionsColumn { get; private set; }
        public string Caption { get { return caption; } set { caption = value; Changed(); } }
        public string FieldName { get { return fieldName; } set { fieldName = value; Changed(); } }
        public string Name { get { return name; } set { name = value; Changed(); } }
        public int Width { get { return width; } set { width = value; Changed(); } }
        public int MinWidth { get { return minWidth; } set { minWidth = value; Changed(); } }
        /// <summary>
        /// Visible and VisibleIndex are independent here, so setting VisibleIndex alone does not
        /// show a column. In DevExpress a VisibleIndex of 0 or more makes the column visible, and
        /// setting Visible to true gives it an index.
        /// </summary>
        public int VisibleIndex { get { return visibleIndex; } set { visibleIndex = value; Changed(); } }
        /// <summary>A column shows only once it is made visible.</summary>
        public bool Visible { get { return visible; } set { visible = value; Changed(); } }
        public RepositoryItem ColumnEdit { get { return columnEdit; } set { columnEdit = value; Changed(); } }
    }

    public class GridColumnCollection : Collection<GridColumn>
    {
        private readonly GridView view;
        internal GridColumnCollection(GridView view) { this.view = view; }

        public void AddRange(GridColumn[] columns)
        {
            foreach (GridColumn c in columns) Add(c);
        }

        protected override void InsertItem(int index, GridColumn item)
        {
            base.InsertItem(index, item);
            item.View = view;
            view.OnLayoutChanged();
        }
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public class BaseView : Component, ISupportInitialize
    {
        private GridControl gridControl;

        public GridControl GridControl
        {
            get { return gridControl; }
            set
            {
                gridControl = value;
                if (value != null && value.MainView == null) value.MainView = this;
            }
        }

        internal bool Initializing;

        /// <summary>Column changes between BeginInit and EndInit are laid out once, at EndInit.</summary>
        public void BeginInit() { Initializing = true; }

        public void EndInit()
        {
            Initializing = false;
            OnLayoutChanged();
        }

        internal virtual void OnLayoutChanged() { }
    }

    public class CellValueChangedEventArgs : EventArgs
    {
        internal CellValueChangedEventArgs() { }
    }

    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);
}

namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridViewAppearances
    {
        internal GridViewAppearances() { EvenRow = new AppearanceObject(); }
        public AppearanceObject EvenRow { get; private set; }
    }

    public class GridOptionsView
    {
        private bool enableAppearanceEvenRow;
        internal Action Changed;
        public bool EnableAppearanceEvenRow { get { return enableAppearanceEvenRow; } set { enableAppearanceEvenRow = value; Changed?.Invoke(); } }
        /// <summary>
        /// ShowGroupPanel is stored but has no effect: this grid never draws a group panel.
        /// DevExpress shows one above the column headers while the option is true.
        /// </summary>
        public bool ShowGroupPanel { get; set; }
    }

    public class GridView : BaseView
    {
        public GridView()
        {
            Columns = new GridColumnCollection(this);
            Appearance = new GridViewAppearances();
            Appearance.EvenRow.Changed += (s, e) => OnLayoutChanged();
            OptionsView = new GridOptionsView();
            OptionsView.Changed = OnLayoutChanged;
        }

        public string Name { get; set; }
        /// <summary>
        /// DetailHeight is stored but ignored, since this grid shows no detail views.
        /// </summary>
        public int DetailHeight { get; set; }
        public GridColumnCollection Columns { get; private set; }
        public GridViewAppearances Appearance { get; private set; }
        public GridOptionsView OptionsView { get; private set; }

        public event CellValueChangedEventHandler CellValueChanging;

        internal void RaiseCellValueChanging(CellValueChangedEventArgs e)
        {
            CellValueChanging?.Invoke(this, e);
        }

        internal override void OnLayoutChanged()
        {
            if (!Initializing && GridControl != null && GridControl.MainView == this) GridControl.RebuildColumns();
        }

        /// <summary>Rows are not sorted or grouped, so a row handle is the index in the data source's list.</summary>
        public int RowCount
        {
            get
            {
                IList list = GridControl == null ? null : GridControl.DataList;
                return list == null ? 0 : list.Count;
            }
        }

        public object GetRowCellValue(int rowHandle, string fieldName)
        {
            IList list = GridControl == null ? null : GridControl.DataList;
            if (list == null || rowHandle < 0 || rowHandle >= list.Count) return null;
            PropertyDescriptor pd = ListBindingHelper.GetListItemProperties(list)[fieldName];
            return pd == null ? null : pd.GetValue(list[rowHandle]);
        }

        /// <summary>One row is selected at a time: the focused one.</summary>
        public int[] GetSelectedRows()
        {
            if (GridControl == null || GridControl.CurrentCellAddress.Y < 0) return new int[0];
            return new[] { GridControl.CurrentCellAddress.Y };
        }
    }
}
