// Stand-in for the desktop ERP client behind the UI API (SAPbouiCOM). It is not the client: it keeps
// the client's state in memory (forms, items, data sources, menus, messages) and does what the
// client does with each call the library makes, raising events the way the client does: a before
// pass that a handler may cancel with BubbleEvent = False, the action, then an after pass with
// ActionSuccess set. Filters handed over with SetFilter restrict an event type to the form types
// listed for it. What only a person does at the client is reached through Person.cs.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace SAPbouiCOM
{
    /// <summary>The entry object: an add-on connects with the string the client passed it.</summary>
    public class SboGuiApi
    {
        private bool _connected;

        /// <summary>
        /// Any non-empty string connects in this stub. The real SboGuiApi.Connect needs the
        /// connection string that the running client handed to the add-on, and it throws for any
        /// other string.
        /// </summary>
        public void Connect(string ConnectionString)
        {
            if (string.IsNullOrEmpty(ConnectionString))
                throw new COMException("Connection - could not connect: no connection string was given; the client passes it as the add-on's first argument.");
            if (ClientApplication.Current == null) ClientApplication.Current = new ClientApplication();
            _connected = true;
        }

        public Application GetApplication()
        {
            if (!_connected) throw new COMException("Connection - not connected.");
            return ClientApplication.Current;
        }
    }

    public class EventFilters
    {
        internal readonly Dictionary<BoEventTypes, EventFilter> Filters = new Dictionary<BoEventTypes, EventFilter>();

        public EventFilter Add(BoEventTypes EventType) => Filters[EventType] = new EventFilter();
    }

    public class EventFilter
    {
        internal readonly List<string> FormTypes = new List<string>();

        public void AddEx(string FormType) => FormTypes.Add(FormType);
    }

    internal class ClientApplication : Application, Desktop, StatusBar, ICompany
    {
        internal static ClientApplication Current;

        internal readonly FormList OpenForms;
        internal readonly MenuList RootMenus;
        internal readonly Dictionary<string, MenuEntry> AllMenus = new Dictionary<string, MenuEntry>();
        internal readonly List<string> MessageBoxes = new List<string>();
        internal string StatusText = "";
        private Dictionary<BoEventTypes, EventFilter> _filters = new Dictionary<BoEventTypes, EventFilter>();
        private readonly SAPbobsCOM.Company _company = new SAPbobsCOM.CompanyClass();

        internal ClientApplication()
        {
            OpenForms = new FormList(this);
            RootMenus = new MenuList(this);
            // Only three top-level menus exist in this stub, whereas the client starts with its
            // whole menu tree.
            foreach (var uid in new[] { "1280", "1281", "1282" })
                RootMenus.Add(uid, uid);
        }

        public event ItemEventHandler ItemEvent;
        public event MenuEventHandler MenuEvent;
        public event RightClickEventHandler RightClickEvent;

        public Forms Forms => OpenForms;
        public Menus Menus => RootMenus;
        public StatusBar StatusBar => this;
        public Desktop Desktop => this;
        public ICompany Company => this;
        /// <summary>
        /// Height and Width are fixed in this stub, while the client's Desktop reports the size of
        /// its actual main window.
        /// </summary>
        public int Height => 900;
        public int Width => 1280;

        public object GetDICompany() => _company;

        /// <summary>
        /// Any type other than form creation parameters gives menu creation parameters here, while
        /// the client's CreateObject builds an object of each requested type.
        /// </summary>
        public object CreateObject(BoCreatableObjectType Object) =>
            Object == BoCreatableObjectType.cot_FormCreationParams ? new CreationParams() : (object)new MenuParams();

        /// <summary>
        /// No dialog appears in this stub and DefaultBtn comes straight back, whereas the client
        /// shows a modal box and returns the button the user pressed.
        /// </summary>
        public int MessageBox(string Text, int DefaultBtn = 1, string Btn1Caption = "Ok", string Btn2Caption = "", string Btn3Caption = "")
        {
            Console.WriteLine("[message box] " + Text);
            MessageBoxes.Add(Text);
            return DefaultBtn;
        }

        public void SetStatusBarMessage(string Text, BoMessageTime Seconds = BoMessageTime.bmt_Medium, bool IsError = true) =>
            SetText(Text, Seconds, IsError ? BoStatusBarMessageType.smt_Error : BoStatusBarMessageType.smt_Warning);

        /// <summary>
        /// Seconds and Type are ignored here, while in the client they set how long the message
        /// shows and in which style.
        /// </summary>
        public void SetText(string Text, BoMessageTime Seconds = BoMessageTime.bmt_Short, BoStatusBarMessageType Type = BoStatusBarMessageType.smt_Error)
        {
            Console.WriteLine("[status bar] " + Text);
            StatusText = Text;
        }

        public void SetFilter(EventFilters Filters) => _filters = new Dictionary<BoEventTypes, EventFilter>(Filters.Filters);

        private bool Passes(BoEventTypes type, string formType) =>
            !_filters.TryGetValue(type, out var f) || f.FormTypes.Contains(formType);

        /// <summary>
        /// One client action on a form: the before pass, the action unless a handler cancelled,
        /// then the after pass. Returns False when cancelled.
        /// </summary>
        internal bool Perform(ClientForm form, BoEventTypes type, string itemUID, bool inner, Action action, string colUID = "", int row = -1)
        {
            if (!Fire(form, type, itemUID, colUID, row, true, inner)) return false;
            action?.Invoke();
            Fire(form, type, itemUID, colUID, row, false, inner);
            return true;
        }

        private bool Fire(ClientForm form, BoEventTypes type, string itemUID, string colUID, int row, bool before, bool inner)
        {
            bool bubble = true;
            if (!Passes(type, form.TypeEx)) return bubble;
            SAPbouiCOM.ItemEvent pVal = new ItemEventArgs { EventType = type, ItemUID = itemUID, ColUID = colUID, Row = row, BeforeAction = before, ActionSuccess = !before, InnerEvent = inner };
            ItemEvent?.Invoke(form.UniqueID, ref pVal, ref bubble);
            return bubble;
        }

        internal void ClickItem(ClientItem item, bool inner)
        {
            if (!Perform(item.Form, BoEventTypes.et_CLICK, item.UniqueID, inner, null)) return;
            if (item.Specific is IPressable pressable)
                Perform(item.Form, BoEventTypes.et_ITEM_PRESSED, item.UniqueID, inner, pressable.Press);
        }

        internal void CloseForm(ClientForm form, bool inner)
        {
            if (!OpenForms.List.Contains(form)) throw new COMException("Form - Invalid Form: the form is already closed.");
            if (!Perform(form, BoEventTypes.et_FORM_CLOSE, "", inner, null)) return;
            Perform(form, BoEventTypes.et_FORM_UNLOAD, "", inner, () => OpenForms.List.Remove(form));
        }

        internal void ChooseMenu(string menuUID)
        {
            if (!AllMenus.ContainsKey(menuUID)) throw new COMException("Menu - no entry " + menuUID + " to choose.");
            var active = OpenForms.List.LastOrDefault();
            if (Passes(BoEventTypes.et_MENU_CLICK, active?.TypeEx) && FireMenu(menuUID, true)) FireMenu(menuUID, false);
        }

        private bool FireMenu(string menuUID, bool before)
        {
            bool bubble = true;
            SAPbouiCOM.MenuEvent pVal = new MenuEventArgs { MenuUID = menuUID, BeforeAction = before };
            MenuEvent?.Invoke(ref pVal, ref bubble);
            return bubble;
        }

        internal bool FireRightClick(ClientForm form, string itemUID, bool before)
        {
            bool bubble = true;
            ContextMenuInfo info = new ContextMenuArgs { FormUID = form.UniqueID, ItemUID = itemUID, BeforeAction = before };
            RightClickEvent?.Invoke(ref info, ref bubble);
            return bubble;
        }
    }

    internal class ItemEventArgs : ItemEvent
    {
        public BoEventTypes EventType { get; set; }
        public string ItemUID { get; set; }
        public string ColUID { get; set; }
        public int Row { get; set; }
        public bool BeforeAction { get; set; }
        public bool ActionSuccess { get; set; }
        public bool InnerEvent { get; set; }
    }

    internal class MenuEventArgs : MenuEvent
    {
        public string MenuUID { get; set; }
        public bool BeforeAction { get; set; }
    }

    internal class ContextMenuArgs : ContextMenuInfo
    {
        public string FormUID { get; set; }
        public string ItemUID { get; set; }
        public bool BeforeAction { get; set; }
    }

    internal class CreationParams : FormCreationParams
    {
        public string UniqueID { get; set; }
        public string FormType { get; set; }
        public string XmlData { get; set; }
        public BoFormBorderStyle BorderStyle { get; set; }
    }

    internal class MenuParams : MenuCreationParams
    {
        public string UniqueID { get; set; }
        public string String { get; set; }
        public BoMenuType Type { get; set; }
        public bool Enabled { get; set; }
    }

    /// <summary>The open forms, the active one last.</summary>
    internal class FormList : Forms
    {
        private readonly ClientApplication _app;
        internal readonly List<ClientForm> List = new List<ClientForm>();

        internal FormList(ClientApplication app) { _app = app; }

        public Form AddEx(FormCreationParams CreationPackage)
        {
            XElement xml = string.IsNullOrEmpty(CreationPackage.XmlData) ? null : XElement.Parse(CreationPackage.XmlData);
            var uid = !string.IsNullOrEmpty(CreationPackage.UniqueID) ? CreationPackage.UniqueID : (string)xml?.Attribute("uid");
            var type = !string.IsNullOrEmpty(CreationPackage.FormType) ? CreationPackage.FormType : (string)xml?.Attribute("type");
            if (string.IsNullOrEmpty(uid)) uid = type + "_" + (List.Count + 1);
            if (List.Any(f => f.UniqueID == uid)) throw new COMException("Form - already exists: " + uid);
            var border = xml == null ? CreationPackage.BorderStyle : (BoFormBorderStyle)(int)xml.Attribute("border");
            var form = new ClientForm(_app, uid, type, border);
            if (xml != null) form.ReadXml(xml);
            List.Add(form);
            return form;
        }

        public Form Item(object Index) =>
            Index is string uid
                ? List.FirstOrDefault(f => f.UniqueID == uid) ?? throw new COMException("Form - Invalid Form: " + uid)
                : List[Convert.ToInt32(Index)];

        public Form ActiveForm => List.LastOrDefault() ?? throw new COMException("Form - no active form.");

        internal void Activate(ClientForm form)
        {
            if (List.Remove(form)) List.Add(form);
        }
    }

    internal class MenuEntry : MenuItem
    {
        internal string UID, Caption;
        internal MenuList Parent;
        public Menus SubMenus { get; }

        internal MenuEntry(ClientApplication app, string uid, string caption, MenuList parent)
        {
            UID = uid; Caption = caption; Parent = parent;
            SubMenus = new MenuList(app);
        }
    }

    /// <summary>The menus under one entry (or the top level); every entry is also known by UID.</summary>
    internal class MenuList : Menus
    {
        private readonly ClientApplication _app;
        internal readonly List<MenuEntry> Entries = new List<MenuEntry>();

        internal MenuList(ClientApplication app) { _app = app; }

        internal MenuEntry Add(string uid, string caption)
        {
            if (_app.AllMenus.ContainsKey(uid)) throw new COMException("Menu - already exists: " + uid);
            var entry = new MenuEntry(_app, uid, caption, this);
            Entries.Add(entry);
            _app.AllMenus[uid] = entry;
            return entry;
        }

        public MenuItem Item(object Index) =>
            _app.AllMenus.TryGetValue(Convert.ToString(Index), out var m) ? m : throw new COMException("Menu - Invalid menu: " + Index);

        public MenuItem AddEx(MenuCreationParams CreationPackage) => Add(CreationPackage.UniqueID, CreationPackage.String);

        public void RemoveEx(string MenuUID)
        {
            var entry = (MenuEntry)Item(MenuUID);
            foreach (var child in ((MenuList)entry.SubMenus).Entries.ToList()) RemoveEx(child.UID);
            entry.Parent.Entries.Remove(entry);
            _app.AllMenus.Remove(MenuUID);
        }
    }
}
