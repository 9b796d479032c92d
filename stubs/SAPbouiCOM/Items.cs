// Stand-in for the desktop ERP client behind the UI API (SAPbouiCOM): its forms, their items and
// each item's specific object, kept in memory. GetAsXML writes a form with its user data sources
// and every item, so that AddEx(XmlData) gives the same form back.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace SAPbouiCOM
{
    internal class ClientForm : Bag, Form
    {
        internal readonly ClientApplication App;
        internal readonly ItemList ItemList;
        internal readonly FormData Data;

        internal ClientForm(ClientApplication app, string uid, string type, BoFormBorderStyle border)
        {
            App = app; UniqueID = uid; TypeEx = type; BorderStyle = border;
            ItemList = new ItemList(this);
            Data = new FormData(this);
        }

        public string UniqueID { get; }
        public string TypeEx { get; }
        public BoFormBorderStyle BorderStyle { get; }
        public string ActiveItem { get => G(""); set => S(value); }
        public bool AutoManaged { get => G(false); set => S(value); }
        public int ClientHeight { get => G(0); set => S(value); }
        public int ClientWidth { get => G(0); set => S(value); }
        public string DefButton { get => G(""); set => S(value); }
        public int Height { get => G(300); set => S(value); }
        public int Left { get => G(0); set => S(value); }
        public BoFormMode Mode { get => G(BoFormMode.fm_OK_MODE); set => S(value); }
        public int PaneLevel { get => G(0); set => S(value); }
        public BoFormStateEnum State { get => G(BoFormStateEnum.fs_Restore); set => S(value); }
        public int SupportedModes { get => G(-1); set => S(value); }
        public string Title { get => G(""); set => S(value); }
        public int Top { get => G(0); set => S(value); }
        public bool Visible { get => G(true); set => S(value); }
        public int Width { get => G(300); set => S(value); }
        public string ReportType { get => G(""); set => S(value); }
        public int MaxHeight { get => G(0); set => S(value); }
        public int MaxWidth { get => G(0); set => S(value); }
        public bool VisibleEx { get => Visible; set => Visible = value; }
        /// <summary>
        /// BusinessObject, ChooseFromLists, DataBrowser and Settings give null in this stub, while
        /// on the client's forms they return objects.
        /// </summary>
        public BusinessObject BusinessObject => null;
        public ChooseFromListCollection ChooseFromLists => null;
        public DataBrowser DataBrowser => null;
        public DataSource DataSources => Data;
        /// <summary>
        /// IsSystem and Modal are always false in this stub, while the client sets them for its own
        /// system forms and for modal forms.
        /// </summary>
        public bool IsSystem => false;
        public Items Items => ItemList;
        public Menus Menu => App.Menus;
        public bool Modal => false;
        public bool Selected => App.OpenForms.List.LastOrDefault() == this;
        public FormSettings Settings => null;
        public int Type => int.TryParse(TypeEx, out var n) ? n : 0;
        public int TypeCount => App.OpenForms.List.Count(f => f.TypeEx == TypeEx);
        public string UDFFormUID => "";

        public void Close() => App.CloseForm(this, true);
        /// <summary>
        /// Freeze does nothing here, while in the client Freeze(true) stops the form from redrawing
        /// until Freeze(false).
        /// </summary>
        public void Freeze(bool newVal) { }
        public void Select() => App.OpenForms.Activate(this);
        /// <summary>
        /// EnableMenu has no effect in this stub, while the client enables or disables that menu
        /// entry for this form.
        /// </summary>
        public void EnableMenu(string MenuUID, bool EnableFlag) { }
        public void Refresh() { }
        public void ResetMenuStatus() { }
        public void Resize(int lWidth, int lHeight) { Width = lWidth; Height = lHeight; }
        public void Update() { }
        public void EnableFormatSearch() { }

        public string GetAsXML()
        {
            var x = new XElement("form", new XAttribute("uid", UniqueID), new XAttribute("type", TypeEx ?? ""), new XAttribute("border", (int)BorderStyle));
            WriteXml(x);
            x.Add(Data.Sources.Select(d => new XElement("datasource", new XAttribute("uid", d.UID), new XAttribute("type", d.DataType), new XAttribute("length", d.Length), new XAttribute("value", d.Value))));
            foreach (var item in ItemList.List)
            {
                var e = new XElement("item", new XAttribute("uid", item.UniqueID), new XAttribute("type", item.Type));
                item.WriteXml(e);
                if (item.Specific is Specific s)
                {
                    var se = new XElement("specific");
                    s.WriteXml(se);
                    e.Add(se);
                }
                x.Add(e);
            }
            return x.ToString();
        }

        internal override void ReadXml(XElement x)
        {
            base.ReadXml(x);
            foreach (var d in x.Elements("datasource"))
                ((ClientUserDataSource)Data.Add((string)d.Attribute("uid"), (BoDataType)Enum.Parse(typeof(BoDataType), (string)d.Attribute("type")), (int)d.Attribute("length"))).Value = (string)d.Attribute("value");
            foreach (var e in x.Elements("item"))
            {
                var item = ItemList.Create((string)e.Attribute("uid"), (BoFormItemTypes)Enum.Parse(typeof(BoFormItemTypes), (string)e.Attribute("type")));
                item.ReadXml(e);
                if (item.Specific is Specific s) s.ReadXml(e.Element("specific"));
            }
        }
    }

    internal class ItemList : Items
    {
        private readonly ClientForm _form;
        internal readonly List<ClientItem> List = new List<ClientItem>();

        internal ItemList(ClientForm form) { _form = form; }

        internal ClientItem Create(string uid, BoFormItemTypes type)
        {
            if (List.Any(i => i.UniqueID == uid)) throw new COMException("Item - already exists: " + uid);
            var item = new ClientItem(_form, uid, type);
            List.Add(item);
            return item;
        }

        public Item Add(string UID, BoFormItemTypes Type) => Create(UID, Type);

        public Item Item(object Index) =>
            Index is string uid
                ? List.FirstOrDefault(i => i.UniqueID == uid) ?? throw new COMException("Item - Invalid item: " + uid)
                : List[Convert.ToInt32(Index)];
    }

    internal class ClientItem : Bag, Item
    {
        internal readonly ClientForm Form;

        internal ClientItem(ClientForm form, string uid, BoFormItemTypes type)
        {
            Form = form; UniqueID = uid; Type = type;
            Specific = MakeSpecific(type);
            if (Specific is Specific s) s.Owner = this;
        }

        private static object MakeSpecific(BoFormItemTypes type)
        {
            switch (type)
            {
                case BoFormItemTypes.it_BUTTON: return new ClientButton();
                case BoFormItemTypes.it_EDIT:
                case BoFormItemTypes.it_EXTEDIT: return new ClientEditText();
                case BoFormItemTypes.it_COMBO_BOX: return new ClientComboBox();
                case BoFormItemTypes.it_CHECK_BOX: return new ClientCheckBox();
                case BoFormItemTypes.it_STATIC: return new ClientStaticText();
                case BoFormItemTypes.it_FOLDER: return new ClientFolder();
                case BoFormItemTypes.it_GRID: return new ClientGrid();
                case BoFormItemTypes.it_PICTURE: return new ClientPictureBox();
                default: return null;
            }
        }

        public string UniqueID { get; }
        public BoFormItemTypes Type { get; }
        public object Specific { get; }
        public bool AffectsFormMode { get => G(true); set => S(value); }
        public int BackColor { get => G(-1); set => S(value); }
        public string Description { get => G(""); set => S(value); }
        public bool DisplayDesc { get => G(false); set => S(value); }
        public bool Enabled { get => G(true); set => S(value); }
        public int FontSize { get => G(-1); set => S(value); }
        public int ForeColor { get => G(-1); set => S(value); }
        public int FromPane { get => G(0); set => S(value); }
        public int Height { get => G(14); set => S(value); }
        public int Left { get => G(0); set => S(value); }
        public string LinkTo { get => G(""); set => S(value); }
        public bool RightJustified { get => G(false); set => S(value); }
        public int TextStyle { get => G(0); set => S(value); }
        public int Top { get => G(0); set => S(value); }
        public int ToPane { get => G(0); set => S(value); }
        public bool Visible { get => G(true); set => S(value); }
        public int Width { get => G(80); set => S(value); }

        public void Click(BoCellClickType ClickType = BoCellClickType.ct_Regular) => Form.App.ClickItem(this, true);
        public void Refresh() { }
        public void Update() { }
        /// <summary>
        /// Auto-managed attributes are not kept in this stub: the getter gives the default and the
        /// setter does nothing, unlike the client, which applies them per form mode.
        /// </summary>
        public BoModeVisualBehavior GetAutoManagedAttribute(BoAutoManagedAttr AttrType, BoAutoFormMode Mode) => default(BoModeVisualBehavior);
        public void SetAutoManagedAttribute(BoAutoManagedAttr AttrType, int ModeMask, BoModeVisualBehavior Behavior) { }
    }

    /// <summary>An item that a click presses (button, check box, folder).</summary>
    internal interface IPressable { void Press(); }

    internal abstract class Specific : Bag
    {
        internal ClientItem Owner;
        public Item Item => Owner;
    }

    /// <summary>
    /// A specific that DataBind can link to a user data source of its form; its value then lives
    /// in that source.
    /// </summary>
    internal abstract class BoundSpecific : Specific, DataBind
    {
        internal string BoundTo { get => G<string>(null); set => S(value); }
        internal string Own { get => G(""); set => S(value); }
        public DataBind DataBind => this;

        public void SetBound(bool Bound, string TableName = "", string Alias = "")
        {
            if (!Bound) { BoundTo = null; return; }
            // Only user data sources can be bound here, while the client also binds to database
            // tables named by TableName and Alias.
            if (!string.IsNullOrEmpty(TableName)) throw new COMException("DataBind - table " + TableName + " is not a data source of this client.");
            Owner.Form.Data.Find(Alias);
            BoundTo = Alias;
        }

        protected string Val
        {
            get => BoundTo == null ? Own : Owner.Form.Data.Find(BoundTo).Value;
            set { if (BoundTo == null) Own = value; else Owner.Form.Data.Find(BoundTo).Value = value ?? ""; }
        }
    }

    internal class ClientButton : Specific, IButton, IPressable
    {
        public string Caption { get => G(""); set => S(value); }
        public string ChooseFromListUID { get => G(""); set => S(value); }
        public string Image { get => G(""); set => S(value); }
        public BoButtonTypes Type { get => G(BoButtonTypes.bt_Caption); set => S(value); }
        /// <summary>
        /// In the client, buttons with UID 1 and 2 act on the form, and 2 closes it. In this stub,
        /// pressing any button does nothing beyond the events it raises.
        /// </summary>
        public void Press() { }
    }

    internal class ClientStaticText : Specific, IStaticText
    {
        public string Caption { get => G(""); set => S(value); }
    }

    internal class ClientPictureBox : Specific, PictureBox
    {
        public string Picture { get => G(""); set => S(value); }
    }

    internal class ClientEditText : BoundSpecific, IEditText
    {
        public bool Active { get => G(false); set => S(value); }
        public int BackColor { get => G(-1); set => S(value); }
        public string ChooseFromListAlias { get => G(""); set => S(value); }
        public string ChooseFromListUID { get => G(""); set => S(value); }
        public int FontSize { get => G(-1); set => S(value); }
        public int ForeColor { get => G(-1); set => S(value); }
        public BoScrollBars ScrollBars { get => G(BoScrollBars.sb_None); set => S(value); }
        public string String { get => Val; set => Val = value; }
        public bool SuppressZeros { get => G(false); set => S(value); }
        public int TabOrder { get => G(0); set => S(value); }
        public int TextStyle { get => G(0); set => S(value); }
        public string Value { get => Val; set => Val = value; }
        public bool IsPassword { get => G(false); set => S(value); }
        public BoPickerType PickerType => default(BoPickerType);
        /// <summary>
        /// ClickPicker does nothing here, while the client opens the field's picker.
        /// </summary>
        public void ClickPicker() { }
    }

    internal class ClientCheckBox : BoundSpecific, ICheckBox, IPressable
    {
        public string Caption { get => G(""); set => S(value); }
        public string ValOn { get => G("Y"); set => S(value); }
        public string ValOff { get => G("N"); set => S(value); }
        public bool Checked { get => Val == ValOn; set => Val = value ? ValOn : ValOff; }
        public void Press() => Checked = !Checked;
    }

    internal class ClientFolder : BoundSpecific, IFolder, IPressable
    {
        public string Caption { get => G(""); set => S(value); }
        public string ValOn { get => G(""); set => S(value); }
        public string ValOff { get => G(""); set => S(value); }
        public bool AutoPaneSelection { get => G(false); set => S(value); }
        public int Pane { get => G(0); set => S(value); }
        public bool Selected { get => G(false); private set => S(value); }
        internal string Group { get => G<string>(null); set => S(value); }

        private IEnumerable<ClientFolder> Grouped =>
            Group == null ? new[] { this } : Owner.Form.ItemList.List.Select(i => i.Specific).OfType<ClientFolder>().Where(f => f.Group == Group);

        public void GroupWith(string TargetUID)
        {
            var target = (ClientFolder)Owner.Form.ItemList.Item(TargetUID).Specific;
            target.Group = target.Group ?? target.Owner.UniqueID;
            foreach (var f in Grouped.ToList()) f.Group = target.Group;
            Group = target.Group;
        }

        public void Select()
        {
            foreach (var f in Grouped) f.Selected = false;
            Selected = true;
            if (BoundTo != null) Val = ValOn;
        }

        public void Press()
        {
            Select();
            Owner.Form.PaneLevel = Pane;
        }
    }

    internal class ClientComboBox : BoundSpecific, ComboBox
    {
        internal readonly ValidValueList Values = new ValidValueList();

        public bool Active { get => G(false); set => S(value); }
        public int TabOrder { get => G(0); set => S(value); }
        public BoExpandType ExpandType { get => G(default(BoExpandType)); set => S(value); }
        public ValidValues ValidValues => Values;
        public ValidValue Selected => Values.List.FirstOrDefault(v => v.Value == Val);
        public string Value => Val;

        public void Select(object Index, BoSearchKey SearchKey = BoSearchKey.psk_Index) => Val = Values.Find(Index, SearchKey).Value;
        public void SelectExclusive(object Index, BoSearchKey SearchKey = BoSearchKey.psk_Index) => Select(Index, SearchKey);

        internal override void WriteXml(XElement e)
        {
            base.WriteXml(e);
            e.Add(Values.List.Select(v => new XElement("validvalue", new XAttribute("value", v.Value), new XAttribute("description", v.Description))));
        }

        internal override void ReadXml(XElement e)
        {
            base.ReadXml(e);
            foreach (var v in e.Elements("validvalue")) Values.Add((string)v.Attribute("value"), (string)v.Attribute("description"));
        }
    }

    internal class ClientValidValue : ValidValue
    {
        public string Value { get; set; }
        public string Description { get; set; }
    }

    internal class ValidValueList : ValidValues
    {
        internal readonly List<ClientValidValue> List = new List<ClientValidValue>();

        public int Count => List.Count;

        public ValidValue Add(string Value, string Description)
        {
            if (List.Any(d => d.Value == Value)) throw new COMException("ValidValues - value already exists: " + Value);
            var added = new ClientValidValue { Value = Value, Description = Description };
            List.Add(added);
            return added;
        }

        internal ClientValidValue Find(object index, BoSearchKey key)
        {
            var s = Convert.ToString(index);
            var found = key == BoSearchKey.psk_Index ? List.ElementAtOrDefault(Convert.ToInt32(index))
                : List.FirstOrDefault(v => (key == BoSearchKey.psk_ByValue ? v.Value : v.Description) == s);
            return found ?? throw new COMException("ValidValues - no valid value " + s);
        }

        public void Remove(object Index, BoSearchKey SearchKey = BoSearchKey.psk_Index) => List.Remove(Find(Index, SearchKey));
    }
}
