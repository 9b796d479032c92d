// Stand-in for the desktop ERP client (SAPbouiCOM): what only a person does at the client, for
// tests and tries. Not part of the UI API. Each action runs through the client's own
// before/after path with InnerEvent False, like the API's own actions, and the client's messages
// are kept here as a person would see them.
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;

namespace SAPbouiCOM
{
    public static class Person
    {
        private static ClientApplication App => ClientApplication.Current ?? throw new COMException("No add-on has connected to the client.");
        private static ClientForm Form(string formUID) => (ClientForm)App.OpenForms.Item(formUID);
        private static ClientItem Item(string formUID, string itemUID) => (ClientItem)Form(formUID).ItemList.Item(itemUID);

        /// <summary>The last text the status bar showed.</summary>
        public static string StatusBar => App.StatusText;

        /// <summary>Every text a message box showed, oldest first.</summary>
        public static IList<string> MessageBoxes => App.MessageBoxes;

        public static void Click(string formUID, string itemUID) => App.ClickItem(Item(formUID, itemUID), false);

        public static void Close(string formUID) => App.CloseForm(Form(formUID), false);

        /// <summary>Moves the focus to the item: the item that had it loses it first.</summary>
        public static void Focus(string formUID, string itemUID)
        {
            var form = Form(formUID);
            Item(formUID, itemUID);
            if (form.ActiveItem == itemUID) return;
            if (form.ItemList.List.Any(i => i.UniqueID == form.ActiveItem))
                App.Perform(form, BoEventTypes.et_LOST_FOCUS, form.ActiveItem, false, null);
            App.Perform(form, BoEventTypes.et_GOT_FOCUS, itemUID, false, () => form.ActiveItem = itemUID);
        }

        /// <summary>Types text into an edit text; the field takes it when validated.</summary>
        public static void Type(string formUID, string itemUID, string text)
        {
            var edit = (IEditText)Item(formUID, itemUID).Specific;
            Focus(formUID, itemUID);
            App.Perform(Form(formUID), BoEventTypes.et_VALIDATE, itemUID, false, () => edit.Value = text);
        }

        /// <summary>Chooses a combo-box entry by its value or its description.</summary>
        public static void Choose(string formUID, string itemUID, string valueOrDescription)
        {
            var combo = (ClientComboBox)Item(formUID, itemUID).Specific;
            var key = combo.Values.List.Any(v => v.Value == valueOrDescription) ? BoSearchKey.psk_ByValue : BoSearchKey.psk_ByDescription;
            var chosen = combo.Values.Find(valueOrDescription, key);
            Focus(formUID, itemUID);
            App.Perform(Form(formUID), BoEventTypes.et_COMBO_SELECT, itemUID, false, () => combo.Select(chosen.Value, BoSearchKey.psk_ByValue));
        }

        /// <summary>Edits one cell of a grid's data table.</summary>
        public static void EditCell(string formUID, string gridUID, string column, int row, object value)
        {
            var table = ((IGrid)Item(formUID, gridUID).Specific).DataTable;
            App.Perform(Form(formUID), BoEventTypes.et_VALIDATE, gridUID, false, () => table.SetValue(column, row, value), column, row);
        }

        /// <summary>Selects these grid rows by their row headers (none where selection is off).</summary>
        public static void SelectRows(string formUID, string gridUID, params int[] rows)
        {
            var grid = (ClientGrid)Item(formUID, gridUID).Specific;
            grid.Selection.Clear();
            foreach (var row in rows)
                App.Perform(Form(formUID), BoEventTypes.et_CLICK, gridUID, false, () =>
                {
                    if (grid.SelectionMode != BoMatrixSelect.ms_None) grid.Selection.Add(row);
                }, "RowsHeader", row);
        }

        /// <summary>A double click on a grid row: its first click selects the row.</summary>
        public static void DoubleClickRow(string formUID, string gridUID, int row)
        {
            SelectRows(formUID, gridUID, row);
            App.Perform(Form(formUID), BoEventTypes.et_DOUBLE_CLICK, gridUID, false, null, "RowsHeader", row);
        }

        /// <summary>
        /// Right-clicks an item: the client asks its handlers, shows the context menu with the
        /// entries it has then (returned, by caption) and, where one is named, chooses it.
        /// </summary>
        public static IList<string> RightClick(string formUID, string itemUID, string choose = null)
        {
            var form = Form(formUID);
            var shown = new List<string>();
            App.Perform(form, BoEventTypes.et_RIGHT_CLICK, itemUID, false, () =>
            {
                if (!App.FireRightClick(form, itemUID, true)) return;
                var entries = ((MenuList)App.RootMenus.Item("1280").SubMenus).Entries.ToList();
                shown.AddRange(entries.Select(e => e.Caption));
                if (choose != null) App.ChooseMenu(entries.First(e => e.Caption == choose).UID);
                App.FireRightClick(form, itemUID, false);
            });
            return shown;
        }

        /// <summary>Chooses a menu entry by its UID; one that doesn't exist is refused.</summary>
        public static void ChooseMenu(string menuUID) => App.ChooseMenu(menuUID);

        public static void Resize(string formUID, int width, int height)
        {
            var form = Form(formUID);
            App.Perform(form, BoEventTypes.et_FORM_RESIZE, "", false, () => form.Resize(width, height));
        }

        /// <summary>
        /// Any other form event a person causes (activating the form, a key, a data operation),
        /// raised through the same before/after path.
        /// </summary>
        public static void FormEvent(string formUID, BoEventTypes eventType)
        {
            var form = Form(formUID);
            App.Perform(form, eventType, "", false, eventType == BoEventTypes.et_FORM_ACTIVATE ? form.Select : (System.Action)null);
        }
    }
}
