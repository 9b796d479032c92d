// Stand-in for the desktop ERP client behind the UI API (SAPbouiCOM): a form's user data sources
// and data tables, and the grid that shows a data table, kept in memory.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;

namespace SAPbouiCOM
{
    internal class FormData : DataSource, UserDataSources, DataTables
    {
        private readonly ClientForm _form;
        internal readonly List<ClientUserDataSource> Sources = new List<ClientUserDataSource>();
        private readonly List<ClientDataTable> _tables = new List<ClientDataTable>();

        internal FormData(ClientForm form) { _form = form; }

        public UserDataSources UserDataSources => this;
        public DataTables DataTables => this;

        public UserDataSource Add(string UID, BoDataType DataType, int Length = 10)
        {
            if (Sources.Any(d => d.UID == UID)) throw new COMException("UserDataSources - already exists: " + UID);
            var source = new ClientUserDataSource { UID = UID, DataType = DataType, Length = Length };
            Sources.Add(source);
            return source;
        }

        internal ClientUserDataSource Find(string uid) =>
            Sources.FirstOrDefault(s => s.UID == uid) ?? throw new COMException("UserDataSources - Invalid data source: " + uid + " on form " + _form.UniqueID);

        public UserDataSource Item(object Index) => Index is string uid ? Find(uid) : Sources[Convert.ToInt32(Index)];

        DataTable DataTables.Item(object Index) =>
            Index is string uid ? _tables.FirstOrDefault(t => t.UniqueID == uid) ?? throw new COMException("DataTables - Invalid data table: " + uid) : _tables[Convert.ToInt32(Index)];

        DataTable DataTables.Add(string UID)
        {
            if (_tables.Any(d => d.UniqueID == UID)) throw new COMException("DataTables - already exists: " + UID);
            var table = new ClientDataTable(UID);
            _tables.Add(table);
            return table;
        }
    }

    internal class ClientUserDataSource : UserDataSource
    {
        internal string UID;
        internal BoDataType DataType;
        internal int Length;
        public string Value { get; internal set; } = "";
    }

    internal class ClientDataColumn : DataColumn
    {
        public string Name { get; set; }
        internal BoFieldsType Type;
    }

    /// <summary>Typed columns and rows: text, a number (Double) or a date per column type.</summary>
    internal class ClientDataTable : DataTable, DataColumns, DataRows
    {
        internal static readonly DateTime EmptyDate = new DateTime(1899, 12, 30);
        internal readonly List<ClientDataColumn> Cols = new List<ClientDataColumn>();
        internal readonly List<object[]> RowList = new List<object[]>();

        internal ClientDataTable(string uid) { UniqueID = uid; }

        public string UniqueID { get; }
        public DataColumns Columns => this;
        public DataRows Rows => this;

        int DataColumns.Count => Cols.Count;
        int DataRows.Count => RowList.Count;
        public IEnumerator GetEnumerator() => Cols.GetEnumerator();

        DataColumn DataColumns.Item(object Index) => Cols[ColumnIndex(Index)];

        public DataColumn Add(string UID, BoFieldsType ColFieldType, int MaxLength = 0)
        {
            if (Cols.Any(d => d.Name == UID)) throw new COMException("DataColumns - already exists: " + UID);
            if (RowList.Count > 0) throw new COMException("DataColumns - columns are added before rows.");
            var column = new ClientDataColumn { Name = UID, Type = ColFieldType };
            Cols.Add(column);
            return column;
        }

        public void Add(int Count = 1)
        {
            for (int i = 0; i < Count; i++) RowList.Add(Cols.Select(c => Convert(c.Type, "")).ToArray());
        }

        public void Clear() => RowList.Clear();

        internal int ColumnIndex(object column)
        {
            int i = column is string name ? Cols.FindIndex(c => c.Name == name) : System.Convert.ToInt32(column);
            if (i < 0 || i >= Cols.Count) throw new COMException("DataTable - Invalid column: " + column);
            return i;
        }

        public object GetValue(object Column, int rowIndex) => RowList[rowIndex][ColumnIndex(Column)];

        public void SetValue(object Column, int rowIndex, object Value)
        {
            int c = ColumnIndex(Column);
            RowList[rowIndex][c] = Convert(Cols[c].Type, Value);
        }

        /// <summary>Refuses a value the column type can't hold, as the client does.</summary>
        private static object Convert(BoFieldsType type, object value)
        {
            var s = value as string;
            switch (type)
            {
                case BoFieldsType.ft_Sum:
                    return value == null || s == "" ? 0.0 : System.Convert.ToDouble(value, CultureInfo.InvariantCulture);
                case BoFieldsType.ft_Date:
                    if (value is DateTime d) return d;
                    return string.IsNullOrEmpty(s) ? EmptyDate : DateTime.ParseExact(s, "yyyyMMdd", CultureInfo.InvariantCulture);
                default:
                    return System.Convert.ToString(value, CultureInfo.CurrentCulture) ?? "";
            }
        }
    }

    internal class ColumnSettings
    {
        internal BoGridColumnType Type;
        internal bool Visible = true, Editable = true, Sortable = true;
        internal string Caption;
        internal BoComboDisplayType DisplayType;
        internal readonly ValidValueList Values = new ValidValueList();
    }

    /// <summary>What Columns.Item hands out: a combo-box column for a gct_ComboBox column.</summary>
    internal class ClientGridColumn : GridColumn, GridColumnTitle
    {
        protected readonly ColumnSettings Settings;

        internal ClientGridColumn(ColumnSettings settings) { Settings = settings; }

        public BoGridColumnType Type { get => Settings.Type; set => Settings.Type = value; }
        public bool Visible { get => Settings.Visible; set => Settings.Visible = value; }
        public bool Editable { get => Settings.Editable; set => Settings.Editable = value; }
        public GridColumnTitle TitleObject => this;
        public bool Sortable { get => Settings.Sortable; set => Settings.Sortable = value; }
        public string Caption { get => Settings.Caption; set => Settings.Caption = value; }
    }

    internal class ClientComboBoxColumn : ClientGridColumn, ComboBoxColumn
    {
        internal ClientComboBoxColumn(ColumnSettings settings) : base(settings) { }

        public BoComboDisplayType DisplayType { get => Settings.DisplayType; set => Settings.DisplayType = value; }
        public ValidValues ValidValues => Settings.Values;
    }

    internal class ClientGrid : Specific, Grid, GridRows, SelectedRows, GridColumns
    {
        private DataTable _table;
        internal readonly Dictionary<string, ColumnSettings> ColumnSettings = new Dictionary<string, ColumnSettings>();
        internal readonly List<int> Selection = new List<int>();

        public int CollapseLevel { get => G(0); set => S(value); }
        public BoMatrixSelect SelectionMode { get => G(BoMatrixSelect.ms_None); set => S(value); }

        /// <summary>The grid shows the table's columns; a new table clears the selection.</summary>
        public DataTable DataTable
        {
            get => _table;
            set
            {
                _table = value;
                Selection.Clear();
                ColumnSettings.Clear();
                if (value is ClientDataTable t)
                    foreach (var c in t.Cols) ColumnSettings[c.Name] = new ColumnSettings { Caption = c.Name };
            }
        }

        public GridRows Rows => this;
        public GridColumns Columns => this;
        public SelectedRows SelectedRows => this;
        /// <summary>
        /// CommonSetting and RowHeaders are null in this stub, while the client's grid returns
        /// objects for its common settings and its row headers.
        /// </summary>
        public CommonSetting CommonSetting => null;
        public RowHeaders RowHeaders => null;

        GridColumn GridColumns.Item(object Index)
        {
            var name = Index is string s ? s : ((ClientDataTable)_table)?.Cols.ElementAtOrDefault(System.Convert.ToInt32(Index))?.Name;
            if (name == null || !ColumnSettings.TryGetValue(name, out var settings)) throw new COMException("GridColumns - Invalid column: " + Index);
            return settings.Type == BoGridColumnType.gct_ComboBox ? new ClientComboBoxColumn(settings) : new ClientGridColumn(settings);
        }

        int SelectedRows.Count => Selection.Count;

        int SelectedRows.Item(object Index, BoOrderType OrderType) =>
            (OrderType == BoOrderType.ot_RowOrder ? Selection.OrderBy(r => r).ToList() : Selection)[System.Convert.ToInt32(Index)];

        /// <summary>
        /// AutoResizeColumns and SetCellFocus do nothing and GetCellFocus gives null in this stub,
        /// whereas the client's grid resizes its columns and moves and reports the cell focus.
        /// </summary>
        public void AutoResizeColumns() { }
        public void SetCellFocus(int RowNum, int ColNum) { }
        public CellPosition GetCellFocus() => null;
        /// <summary>
        /// The grid row index comes back unchanged here. The client maps it to the data table row,
        /// which differs when the grid collapses rows into groups.
        /// </summary>
        public int GetDataTableRowIndex(int rowIndex) => rowIndex;
    }
}
