// Stand-in for the client's UI API (SAPbouiCOM): the enumerations, with the members the library
// and the stand-in use. The numbers are the stand-in's own.
namespace SAPbouiCOM
{
    public enum BoEventTypes
    {
        et_ALL_EVENTS, et_CLICK, et_COMBO_SELECT, et_DOUBLE_CLICK, et_GOT_FOCUS, et_ITEM_PRESSED,
        et_KEY_DOWN, et_LOST_FOCUS, et_RIGHT_CLICK, et_VALIDATE, et_MATRIX_LINK_PRESSED,
        et_MATRIX_COLLAPSE_PRESSED, et_MENU_CLICK, et_FORM_ACTIVATE, et_FORM_CLOSE, et_FORM_DATA_ADD,
        et_FORM_DATA_DELETE, et_FORM_DATA_LOAD, et_FORM_DATA_UPDATE, et_FORM_DEACTIVATE,
        et_FORM_KEY_DOWN, et_FORM_LOAD, et_FORM_MENU_HILIGHT, et_FORM_RESIZE, et_FORM_UNLOAD
    }

    public enum BoFormItemTypes
    {
        it_BUTTON, it_CHECK_BOX, it_COMBO_BOX, it_EDIT, it_EXTEDIT, it_FOLDER, it_GRID, it_PICTURE,
        it_RECTANGLE, it_STATIC
    }

    public enum BoFormMode { fm_FIND_MODE, fm_OK_MODE, fm_UPDATE_MODE }
    public enum BoFormStateEnum { fs_Restore }
    public enum BoCellClickType { ct_Regular }
    public enum BoButtonTypes { bt_Caption }
    public enum BoScrollBars { sb_None }
    public enum BoSearchKey { psk_Index, psk_ByValue, psk_ByDescription }
    public enum BoMatrixSelect { ms_None, ms_Auto }
    public enum BoDataType { dt_SHORT_TEXT }
    public enum BoCreatableObjectType { cot_FormCreationParams, cot_MenuCreationParams }
    public enum BoMessageTime { bmt_Short, bmt_Medium }
    public enum BoStatusBarMessageType { smt_None, smt_Warning, smt_Error }
    public enum BoFieldsType { ft_AlphaNumeric, ft_Date, ft_Sum }
    public enum BoGridColumnType { gct_EditText, gct_ComboBox }
    public enum BoComboDisplayType { cdt_Description }
    public enum BoOrderType { ot_RowOrder, ot_SelectionOrder }
    public enum BoMenuType { mt_STRING }
    /// <summary>
    /// These enumerations have no members in this stub, unlike the library's, so only their default
    /// value, zero, can be named.
    /// </summary>
    public enum BoTextStyle { }
    public enum BoFormBorderStyle { }
    public enum BoPickerType { }
    public enum BoExpandType { }
    public enum BoAutoManagedAttr { }
    public enum BoAutoFormMode { }
    public enum BoModeVisualBehavior { }
}
