// Stand-in for the client's UI API (SAPbouiCOM): the interfaces, written from the library's calls.
// The I-interfaces declare exactly what the classes in B1Forms/src/Interfaces implement; the
// types the library names in its variables inherit them. Client.cs, Items.cs and Data.cs hold the
// in-memory client behind them.
using System.Collections;

namespace SAPbouiCOM
{
    public delegate void ItemEventHandler(string FormUID, ref ItemEvent pVal, ref bool BubbleEvent);
    public delegate void MenuEventHandler(ref MenuEvent pVal, ref bool BubbleEvent);
    public delegate void RightClickEventHandler(ref ContextMenuInfo eventInfo, ref bool BubbleEvent);

    public interface Application
    {
        event ItemEventHandler ItemEvent;
        event MenuEventHandler MenuEvent;
        event RightClickEventHandler RightClickEvent;
        Forms Forms { get; }
        Menus Menus { get; }
        StatusBar StatusBar { get; }
        Desktop Desktop { get; }
        ICompany Company { get; }
        object CreateObject(BoCreatableObjectType Object);
        int MessageBox(string Text, int DefaultBtn = 1, string Btn1Caption = "Ok", string Btn2Caption = "", string Btn3Caption = "");
        void SetStatusBarMessage(string Text, BoMessageTime Seconds = BoMessageTime.bmt_Medium, bool IsError = true);
        void SetFilter(EventFilters Filters);
    }

    /// <summary>The UI API's company: hands out the data API company of the same session.</summary>
    public interface ICompany { object GetDICompany(); }

    public interface Desktop { int Height { get; } int Width { get; } }
    public interface StatusBar { void SetText(string Text, BoMessageTime Seconds = BoMessageTime.bmt_Short, BoStatusBarMessageType Type = BoStatusBarMessageType.smt_Error); }

    public interface Forms
    {
        Form AddEx(FormCreationParams CreationPackage);
        Form Item(object Index);
        Form ActiveForm { get; }
    }

    public interface FormCreationParams
    {
        string UniqueID { get; set; }
        string FormType { get; set; }
        string XmlData { get; set; }
        BoFormBorderStyle BorderStyle { get; set; }
    }

    public interface MenuCreationParams
    {
        string UniqueID { get; set; }
        string String { get; set; }
        BoMenuType Type { get; set; }
        bool Enabled { get; set; }
    }

    public interface Menus
    {
        MenuItem Item(object Index);
        MenuItem AddEx(MenuCreationParams CreationPackage);
        void RemoveEx(string MenuUID);
    }

    public interface MenuItem { Menus SubMenus { get; } }

    public interface ItemEvent
    {
        BoEventTypes EventType { get; }
        string ItemUID { get; }
        string ColUID { get; }
        int Row { get; }
        bool BeforeAction { get; }
        bool ActionSuccess { get; }
        bool InnerEvent { get; }
    }

    public interface MenuEvent { string MenuUID { get; } bool BeforeAction { get; } }
    public interface ContextMenuInfo { string FormUID { get; } string ItemUID { get; } bool BeforeAction { get; } }

    public interface IForm
    {
        string ActiveItem { get; set; }
        bool AutoManaged { get; set; }
        int ClientHeight { get; set; }
        int ClientWidth { get; set; }
        string DefButton { get; set; }
        int Height { get; set; }
        int Left { get; set; }
        BoFormMode Mode { get; set; }
        int PaneLevel { get; set; }
        BoFormStateEnum State { get; set; }
        int SupportedModes { get; set; }
        string Title { get; set; }
        int Top { get; set; }
        bool Visible { get; set; }
        int Width { get; set; }
        string ReportType { get; set; }
        int MaxHeight { get; set; }
        int MaxWidth { get; set; }
        bool VisibleEx { get; set; }
        BoFormBorderStyle BorderStyle { get; }
        BusinessObject BusinessObject { get; }
        ChooseFromListCollection ChooseFromLists { get; }
        DataBrowser DataBrowser { get; }
        DataSource DataSources { get; }
        bool IsSystem { get; }
        Items Items { get; }
        Menus Menu { get; }
        bool Modal { get; }
        bool Selected { get; }
        FormSettings Settings { get; }
        int Type { get; }
        int TypeCount { get; }
        string TypeEx { get; }
        string UniqueID { get; }
        string UDFFormUID { get; }
        void Close();
        void Freeze(bool newVal);
        string GetAsXML();
        void Select();
        void EnableMenu(string MenuUID, bool EnableFlag);
        void Refresh();
        void ResetMenuStatus();
        void Resize(int lWidth, int lHeight);
        void Update();
        void EnableFormatSearch();
    }

    public interface Form : IForm { }

    public interface IItems
    {
        Item Add(string UID, BoFormItemTypes Type);
        Item Item(object Index);
    }

    public interface Items : IItems { }

    public interface IItem
    {
        bool AffectsFormMode { get; set; }
        int BackColor { get; set; }
        string Description { get; set; }
        bool DisplayDesc { get; set; }
        bool Enabled { get; set; }
        int FontSize { get; set; }
        int ForeColor { get; set; }
        int FromPane { get; set; }
        int Height { get; set; }
        int Left { get; set; }
        string LinkTo { get; set; }
        bool RightJustified { get; set; }
        int TextStyle { get; set; }
        int Top { get; set; }
        int ToPane { get; set; }
        bool Visible { get; set; }
        int Width { get; set; }
        object Specific { get; }
        BoFormItemTypes Type { get; }
        string UniqueID { get; }
        void Click(BoCellClickType ClickType = BoCellClickType.ct_Regular);
        void Refresh();
        void Update();
        BoModeVisualBehavior GetAutoManagedAttribute(BoAutoManagedAttr AttrType, BoAutoFormMode Mode);
        void SetAutoManagedAttribute(BoAutoManagedAttr AttrType, int ModeMask, BoModeVisualBehavior Behavior);
    }

    public interface Item : IItem { }

    public interface IButton
    {
        string Caption { get; set; }
        string ChooseFromListUID { get; set; }
        string Image { get; set; }
        BoButtonTypes Type { get; set; }
        Item Item { get; }
    }

    public interface IEditText
    {
        bool Active { get; set; }
        int BackColor { get; set; }
        string ChooseFromListAlias { get; set; }
        string ChooseFromListUID { get; set; }
        int FontSize { get; set; }
        int ForeColor { get; set; }
        BoScrollBars ScrollBars { get; set; }
        string String { get; set; }
        bool SuppressZeros { get; set; }
        int TabOrder { get; set; }
        int TextStyle { get; set; }
        string Value { get; set; }
        bool IsPassword { get; set; }
        DataBind DataBind { get; }
        BoPickerType PickerType { get; }
        Item Item { get; }
        void ClickPicker();
    }

    public interface IStaticText { string Caption { get; set; } Item Item { get; } }

    public interface IGrid
    {
        int CollapseLevel { get; set; }
        DataTable DataTable { get; set; }
        BoMatrixSelect SelectionMode { get; set; }
        GridRows Rows { get; }
        GridColumns Columns { get; }
        CommonSetting CommonSetting { get; }
        Item Item { get; }
        RowHeaders RowHeaders { get; }
        void AutoResizeColumns();
        void SetCellFocus(int RowNum, int ColNum);
        CellPosition GetCellFocus();
        int GetDataTableRowIndex(int rowIndex);
    }

    public interface Grid : IGrid { }

    public interface IFolder
    {
        string Caption { get; set; }
        string ValOff { get; set; }
        string ValOn { get; set; }
        bool AutoPaneSelection { get; set; }
        int Pane { get; set; }
        DataBind DataBind { get; }
        bool Selected { get; }
        Item Item { get; }
        void GroupWith(string TargetUID);
        void Select();
    }

    public interface ICheckBox
    {
        string Caption { get; set; }
        bool Checked { get; set; }
        string ValOff { get; set; }
        string ValOn { get; set; }
        DataBind DataBind { get; }
        Item Item { get; }
    }

    public interface IComboBox
    {
        bool Active { get; set; }
        int TabOrder { get; set; }
        BoExpandType ExpandType { get; set; }
        DataBind DataBind { get; }
        ValidValue Selected { get; }
        ValidValues ValidValues { get; }
        string Value { get; }
        Item Item { get; }
        void Select(object Index, BoSearchKey SearchKey = BoSearchKey.psk_Index);
        void SelectExclusive(object Index, BoSearchKey SearchKey = BoSearchKey.psk_Index);
    }

    public interface ComboBox : IComboBox { }

    public interface IPictureBox { string Picture { get; set; } Item Item { get; } }
    public interface PictureBox : IPictureBox { }

    public interface DataBind { void SetBound(bool Bound, string TableName = "", string Alias = ""); }

    public interface DataSource { UserDataSources UserDataSources { get; } DataTables DataTables { get; } }

    public interface UserDataSources
    {
        UserDataSource Add(string UID, BoDataType DataType, int Length = 10);
        UserDataSource Item(object Index);
    }

    public interface UserDataSource { string Value { get; } }

    public interface DataTables { DataTable Item(object Index); DataTable Add(string UID); }

    public interface DataTable
    {
        string UniqueID { get; }
        DataColumns Columns { get; }
        DataRows Rows { get; }
        object GetValue(object Column, int rowIndex);
        void SetValue(object Column, int rowIndex, object Value);
    }

    public interface DataColumns : IEnumerable
    {
        int Count { get; }
        DataColumn Item(object Index);
        DataColumn Add(string UID, BoFieldsType ColFieldType, int MaxLength = 0);
    }

    public interface DataColumn { string Name { get; } }
    public interface DataRows { int Count { get; } void Add(int Count = 1); void Clear(); }

    public interface GridRows { SelectedRows SelectedRows { get; } }
    public interface SelectedRows { int Count { get; } int Item(object Index, BoOrderType OrderType); }
    public interface GridColumns { GridColumn Item(object Index); }

    public interface GridColumn
    {
        BoGridColumnType Type { get; set; }
        bool Visible { get; set; }
        bool Editable { get; set; }
        GridColumnTitle TitleObject { get; }
    }

    public interface GridColumnTitle { bool Sortable { get; set; } string Caption { get; set; } }

    public interface ComboBoxColumn : GridColumn
    {
        BoComboDisplayType DisplayType { get; set; }
        ValidValues ValidValues { get; }
    }

    public interface ValidValues
    {
        int Count { get; }
        ValidValue Add(string Value, string Description);
        void Remove(object Index, BoSearchKey SearchKey = BoSearchKey.psk_Index);
    }

    public interface ValidValue { string Value { get; } string Description { get; } }

    /// <summary>
    /// These interfaces declare no members in this stub, while the UI API's versions carry members,
    /// for example DataBrowser's BrowseBy and ChooseFromListCollection's Add and Item.
    /// </summary>
    public interface BusinessObject { }
    public interface ChooseFromListCollection { }
    public interface DataBrowser { }
    public interface FormSettings { }
    public interface CommonSetting { }
    public interface RowHeaders { }
    public interface CellPosition { }
}
