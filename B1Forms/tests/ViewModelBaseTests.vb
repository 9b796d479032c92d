''' <summary>
''' Exercises binding between models and an SAP Business One form: ControlMap attributes on the
''' models set column order, visibility, editability, combo values and formats, and the form's
''' controls are named after their bindings. Each test gets a fresh form, model and view model from
''' the constructor, which calls Init before any AddBinding; Dispose releases the view model and
''' closes the form unless a test already did. ResetBindings pushes model values into the controls,
''' then tests act through Person calls and check the model, the grid's data table, the form mode,
''' the button caption and the title.
''' </summary>
Public Class LineModel
    Inherits ModelBase
    ''' <summary>
    ''' Backing fields; each setter passes one to SetField with a lambda naming the property, so a
    ''' change is reported under that property's name.
    ''' </summary>
    Private _Qty As Decimal, _Code As String, _Due As Date, _Done As Boolean, _Kind As String

    ''' <summary>
    ''' Order fixes the grid column position: Code 0, Due 1, Qty 2, Done 3, Kind 4, with an #AUX#
    ''' column after them.
    ''' </summary>
    <ControlMap(Order:=2)>
    Public Property Qty As Decimal
        Get
            Return _Qty
        End Get
        Set(value As Decimal)
            SetField(_Qty, value, Function() Qty)
        End Set
    End Property

    <ControlMap(Order:=0, ColumnEditable:=False)>
    Public Property Code As String
        Get
            Return _Code
        End Get
        Set(value As String)
            SetField(_Code, value, Function() Code)
        End Set
    End Property

    ''' <summary>
    ''' Stored in the table as text: 15 January 2024 becomes 20240115, and a line left with the
    ''' default date gets an empty cell.
    ''' </summary>
    <ControlMap(SAPbouiCOM.BoFieldsType.ft_AlphaNumeric, Order:=1)>
    Public Property Due As Date
        Get
            Return _Due
        End Get
        Set(value As Date)
            SetField(_Due, value, Function() Due)
        End Set
    End Property

    ''' <summary>
    ''' Kept as a column but hidden; its cells hold Y for True and take N to set False.
    ''' </summary>
    <ControlMap(Order:=3, ColumnVisible:=False)>
    Public Property Done As Boolean
        Get
            Return _Done
        End Get
        Set(value As Boolean)
            SetField(_Done, value, Function() Done)
        End Set
    End Property

    ''' <summary>
    ''' Its combo column gets its two values from KindValues and the caption Tipo, and its title is
    ''' not sortable.
    ''' </summary>
    <ControlMap(Order:=4, ColumnType:=SAPbouiCOM.BoGridColumnType.gct_ComboBox, ColumnValidValuesHandler:=GetType(KindValues), ColumnDescription:="Tipo")>
    Public Property Kind As String
        Get
            Return _Kind
        End Get
        Set(value As String)
            SetField(_Kind, value, Function() Kind)
        End Set
    End Property

    ''' <summary>No ControlMap: not a column.</summary>
    Public Property Note As String
End Class

Public Class OrderModel
    Inherits ModelBase
    Private _Description As String, _Amount As Decimal, _Due As Date, _Status As Integer, _Active As Boolean, _Flag As String

    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            SetField(_Description, value, Function() Description)
        End Set
    End Property

    Public Property Amount As Decimal
        Get
            Return _Amount
        End Get
        Set(value As Decimal)
            SetField(_Amount, value, Function() Amount)
        End Set
    End Property

    ''' <summary>
    ''' The text box shows 31 December 2024 as 2024-12-31, while 1 January 1900 shows as an empty
    ''' box.
    ''' </summary>
    <ControlMap(FormatPattern:="yyyy-MM-dd")>
    Public Property Due As Date
        Get
            Return _Due
        End Get
        Set(value As Date)
            SetField(_Due, value, Function() Due)
        End Set
    End Property

    ''' <summary>
    ''' Values come from StatusValues; Status 1 selects Fechado although Fechado is the third entry,
    ''' and choosing Cancelado sets 2.
    ''' </summary>
    <ControlMap(ColumnValidValuesHandler:=GetType(StatusValues))>
    Public Property Status As Integer
        Get
            Return _Status
        End Get
        Set(value As Integer)
            SetField(_Status, value, Function() Status)
        End Set
    End Property

    Public Property Active As Boolean
        Get
            Return _Active
        End Get
        Set(value As Boolean)
            SetField(_Active, value, Function() Active)
        End Set
    End Property

    ''' <summary>
    ''' A String bound to a check box: the value S shows as checked.
    ''' </summary>
    Public Property Flag As String
        Get
            Return _Flag
        End Get
        Set(value As String)
            SetField(_Flag, value, Function() Flag)
        End Set
    End Property

    ''' <summary>
    ''' Read-only collection; the grid follows each Add, RemoveAt and line edit, and such a change
    ''' puts the form in update mode.
    ''' </summary>
    Public ReadOnly Property Lines As ObservableCollection(Of LineModel) = New ObservableCollection(Of LineModel)
End Class

Public Class StatusValues
    Implements IComboBoxValidValuesHandler
    Public Sub AddTo(ByRef cbl As SAPbouiCOM.ComboBox) Implements IComboBoxValidValuesHandler.AddTo
        ' Not in the order of their values, so a value is never taken for a position.
        cbl.ValidValues.Add("0", "Aberto")
        cbl.ValidValues.Add("2", "Cancelado")
        cbl.ValidValues.Add("1", "Fechado")
    End Sub
End Class

Public Class KindValues
    Implements IComboBoxColumnValidValuesHandler
    ''' <summary>
    ''' Column variant of the handler, filling a ComboBoxColumn rather than a ComboBox.
    ''' </summary>
    Public Sub AddTo(ByRef cbl As SAPbouiCOM.ComboBoxColumn) Implements IComboBoxColumnValidValuesHandler.AddTo
        cbl.ValidValues.Add("P", "Peça")
        cbl.ValidValues.Add("S", "Serviço")
    End Sub
End Class

Public Class OrderForm
    Inherits FormAdapter
    ''' <summary>
    ''' Friend so the tests can hand the button to Init, after which its caption follows the form
    ''' mode.
    ''' </summary>
    Friend btnOK As New ButtonAdapter With {.Name = "btnOK"}
    Public Sub New()
        MyBase.New()
        ' Names match the keys given to AddBinding; txtDescription, lblDescription and
        ' btnDescription all bind to Description, so the text box, label and button show the same
        ' value.
        Controls.AddRange(New Control() {btnOK,
            New EditTextAdapter With {.Name = "txtDescription"},
            New EditTextAdapter With {.Name = "txtAmount"},
            New EditTextAdapter With {.Name = "txtDueDate"},
            New ComboBoxAdapter With {.Name = "cboStatus"},
            New CheckBoxAdapter With {.Name = "chkActive"},
            New CheckBoxAdapter With {.Name = "chkFlag"},
            New StaticTextAdapter With {.Name = "lblDescription"},
            New ButtonAdapter With {.Name = "btnDescription"},
            New GridAdapter With {.Name = "grdLines", .SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Auto}})
        Name = "OrderForm"
        Title = "Pedido"
        Size = New System.Drawing.Size(400, 300)
        [WithEvents] = True
    End Sub
End Class

''' <summary>Formats and parses as a user of this culture does, on this thread until disposed.</summary>
Friend Class CultureScope
    Implements IDisposable
    ''' <summary>
    ''' Captured by the field initializer, which runs before the constructor body replaces the
    ''' culture, so Dispose restores the culture in force before the scope.
    ''' </summary>
    Private ReadOnly _Previous As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    Public Sub New(Name As String)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(Name)
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = _Previous
    End Sub
End Class

''' <summary>
''' xUnit builds a new instance for each test and disposes it afterwards, so every test starts from
''' the constructor's form, model and bindings.
''' </summary>
Public Class ViewModelBaseTests
    Implements IDisposable
    Private ReadOnly View As New OrderForm
    ''' <summary>
    ''' Set before Init, so these values do not count as changes and the form starts in OK mode.
    ''' </summary>
    Private ReadOnly Model As New OrderModel With {.Description = "Caneta", .Amount = 1234.5D, .Due = New Date(2024, 12, 31), .Status = 1, .Active = True, .Flag = "S"}
    Private ReadOnly VM As New ViewModelBase

    Public Sub New()
        Model.Lines.Add(New LineModel With {.Code = "A1", .Due = New Date(2024, 1, 15), .Qty = 2.5D, .Done = True, .Kind = "P"})
        ' Left without Due or Qty so the grid shows the empty-date and zero cases.
        Model.Lines.Add(New LineModel With {.Code = "A2", .Kind = "S"})
        View.Show()
        VM.Init(View, Model, View.btnOK)
        For Each b In {"txtDescription", "lblDescription", "btnDescription"}
            VM.AddBinding(b, "Description")
        Next
        VM.AddBinding("txtAmount", "Amount")
        VM.AddBinding("txtDueDate", "Due")
        VM.AddBinding("cboStatus", "Status")
        VM.AddBinding("chkActive", "Active")
        VM.AddBinding("chkFlag", "Flag")
        ' The lambda is what the grid's add entry runs; it appends a line coded novo.
        VM.AddBinding("grdLines", "Lines", Sub() Model.Lines.Add(New LineModel With {.Code = "novo"}))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        VM.Dispose()
        ' The closing test has already closed the form, so it is closed here only while still
        ' open.
        If Not View.IsDisposed Then View.SBOForm.Close()
    End Sub

    Private Function Item(Of T)(UID As String) As T
        Return DirectCast(View.SBOForm.Items.Item(UID).Specific, T)
    End Function

    ''' <summary>
    ''' Reads one column of every row in the grid's data table, in row order.
    ''' </summary>
    Private Function Cells(Column As String) As Object()
        Dim table = Item(Of SAPbouiCOM.IGrid)("grdLines").DataTable
        Return Enumerable.Range(0, table.Rows.Count).Select(Function(r) table.GetValue(Column, r)).ToArray
    End Function

    <Fact>
    Public Sub ModelValuesReachTheControlsAndAChangePutsTheFormInUpdateMode()
        Assert.Equal(SAPbouiCOM.BoFormMode.fm_OK_MODE, View.SBOForm.Mode)
        Assert.Equal("OK", Item(Of SAPbouiCOM.IButton)("btnOK").Caption)
        Assert.Equal("Pedido (status: sem modificações)", View.SBOForm.Title)
        Using New CultureScope("pt-BR")
            ' ResetBindings runs inside the scope so numbers are formatted with the pt-BR comma;
            ' the same decimal shows a point under en-US further down.
            VM.ResetBindings()
            Assert.Equal("Caneta", Item(Of SAPbouiCOM.IEditText)("txtDescription").String)
            Assert.Equal("Caneta", Item(Of SAPbouiCOM.IStaticText)("lblDescription").Caption)
            Assert.Equal("Caneta", Item(Of SAPbouiCOM.IButton)("btnDescription").Caption)
            Assert.Equal("1234,5000000000", Item(Of SAPbouiCOM.IEditText)("txtAmount").String)
            Assert.Equal("2024-12-31", Item(Of SAPbouiCOM.IEditText)("txtDueDate").String)
            Assert.True(Item(Of SAPbouiCOM.ICheckBox)("chkActive").Checked)
            Assert.True(Item(Of SAPbouiCOM.ICheckBox)("chkFlag").Checked)
            Dim combo = Item(Of SAPbouiCOM.IComboBox)("cboStatus")
            Assert.Equal("Fechado", combo.Selected.Description)

            Model.Status = 2
            Model.Due = New Date(1900, 1, 1)
            Assert.Equal("Cancelado", combo.Selected.Description)
            Assert.Equal(3, combo.ValidValues.Count)
            Assert.Equal("", Item(Of SAPbouiCOM.IEditText)("txtDueDate").String)
            ' Any model change after Init moves the form to update mode, renames the button
            ' Atualizar and changes the title suffix.
            Assert.Equal(SAPbouiCOM.BoFormMode.fm_UPDATE_MODE, View.SBOForm.Mode)
            Assert.Equal("Atualizar", Item(Of SAPbouiCOM.IButton)("btnOK").Caption)
            Assert.Equal("Pedido (status: modificado)", View.SBOForm.Title)
        End Using
        Using New CultureScope("en-US")
            VM.ResetBindings()
            Assert.Equal("1234.5000000000", Item(Of SAPbouiCOM.IEditText)("txtAmount").String)
        End Using
    End Sub

    <Fact>
    Public Sub AListFillsATableAndTheGridFollowsTheCollection()
        VM.ResetBindings()
        Dim grid = Item(Of SAPbouiCOM.IGrid)("grdLines")
        Dim table = grid.DataTable
        Assert.Equal("Lines", table.UniqueID)
        ' The data table takes the property name as its id and lists the mapped columns by Order,
        ' skipping Note, then #AUX#.
        Assert.Equal({"Code", "Due", "Qty", "Done", "Kind", "#AUX#"}, From c As SAPbouiCOM.DataColumn In table.Columns Select c.Name)
        Assert.Equal(New Object() {"A1", "20240115", 2.5, "Y", "P", ""}, Enumerable.Range(0, 6).Select(Function(c) table.GetValue(c, 0)))
        Assert.Equal("", table.GetValue("Due", 1))
        Assert.False(grid.Columns.Item("#AUX#").Visible)
        Assert.False(grid.Columns.Item("Done").Visible)
        Assert.False(grid.Columns.Item("Code").Editable)
        Dim kind = DirectCast(grid.Columns.Item("Kind"), SAPbouiCOM.ComboBoxColumn)
        Assert.Equal(2, kind.ValidValues.Count)
        Assert.Equal("Tipo", kind.TitleObject.Caption)
        Assert.False(kind.TitleObject.Sortable)

        Model.Lines.Add(New LineModel With {.Code = "B1"})
        Assert.Equal({"A1", "A2", "B1"}, Cells("Code"))
        Model.Lines.RemoveAt(0)
        Assert.Equal({"A2", "B1"}, Cells("Code"))
        Model.Lines(1).Qty = 9
        ' After removing A1, B1 is row 1, so its Qty of 9 sits beside A2's default 0.
        Assert.Equal({0.0, 9.0}, Cells("Qty"))
        Assert.Equal(SAPbouiCOM.BoFormMode.fm_UPDATE_MODE, View.SBOForm.Mode)
    End Sub

    <Fact>
    Public Sub APersonsEntriesReachTheModel()
        Dim uid = View.UniqueID
        Using New CultureScope("pt-BR")
            VM.ResetBindings()
            SAPbouiCOM.Person.Type(uid, "txtDescription", "Lápis")
            Assert.Equal("Lápis", Model.Description)
            ' The label bound to the same property follows the edited text box.
            Assert.Equal("Lápis", Item(Of SAPbouiCOM.IStaticText)("lblDescription").Caption)
            ' Parsed with the thread culture, so 10,25 under pt-BR gives 10.25.
            SAPbouiCOM.Person.Type(uid, "txtAmount", "10,25")
            Assert.Equal(10.25D, Model.Amount)
            SAPbouiCOM.Person.Choose(uid, "cboStatus", "Cancelado")
            Assert.Equal(2, Model.Status)
            ' A click toggles Active from True to False.
            SAPbouiCOM.Person.Click(uid, "chkActive")
            Assert.False(Model.Active)
            ' Text of only a space sets Description to Nothing.
            SAPbouiCOM.Person.Type(uid, "txtDescription", " ")
            Assert.Null(Model.Description)
            SAPbouiCOM.Person.EditCell(uid, "grdLines", "Qty", 1, 7)
            Assert.Equal(7D, Model.Lines(1).Qty)
            SAPbouiCOM.Person.EditCell(uid, "grdLines", "Done", 0, "N")
            Assert.False(Model.Lines(0).Done)
        End Using
    End Sub

    <Fact>
    Public Sub AnEntryThatCantBeConvertedIsReportedAndTheBindingKeepsWorking()
        Dim uid = View.UniqueID
        ' Taken from Convert.ChangeType so the expected status bar text is matched without being
        ' written out.
        Dim message = Assert.Throws(Of FormatException)(Function() Convert.ChangeType("abc", GetType(Date))).Message
        VM.ResetBindings()
        SAPbouiCOM.Person.EditCell(uid, "grdLines", "Due", 0, "abc")
        ' The bad cell is reported on the status bar, Due keeps its old value, and setting Due
        ' afterwards still reaches the cell.
        Assert.Equal(message, SAPbouiCOM.Person.StatusBar)
        Assert.Equal(New Date(2024, 1, 15), Model.Lines(0).Due)
        Model.Lines(0).Due = New Date(2025, 3, 1)
        Assert.Equal("20250301", Cells("Due")(0))

        SAPbouiCOM.Person.Type(uid, "txtAmount", "abc")
        Assert.Equal(Assert.Throws(Of FormatException)(Function() Convert.ChangeType("abc", GetType(Decimal))).Message, SAPbouiCOM.Person.StatusBar)
        ' The same holds for a text box: the bad entry is dropped and a later model change still
        ' reaches it.
        SAPbouiCOM.Person.Type(uid, "txtDueDate", "abc")
        Assert.Equal(New Date(2024, 12, 31), Model.Due)
        Model.Due = New Date(2025, 3, 1)
        Assert.Equal("2025-03-01", Item(Of SAPbouiCOM.IEditText)("txtDueDate").String)
    End Sub

    <Fact>
    Public Sub ClosingWithUnsavedChangesAsksAndTheDefaultAnswerKeepsTheFormOpen()
        VM.ResetBindings()
        Model.Description = "Borracha"
        ' Unsaved changes make the close ask first, and with the answer Person gives the form
        ' stays open.
        SAPbouiCOM.Person.Close(View.UniqueID)
        Assert.Equal("As modificações não foram salvas e serão perdidas. Deseja continuar?", SAPbouiCOM.Person.MessageBoxes.Last)
        Assert.False(View.IsDisposed)
        Dim asked = SAPbouiCOM.Person.MessageBoxes.Count
        ' Back in OK mode nothing is unsaved, so closing asks nothing and the form goes.
        VM.SetViewState(SAPbouiCOM.BoFormMode.fm_OK_MODE)
        SAPbouiCOM.Person.Close(View.UniqueID)
        Assert.True(View.IsDisposed)
        Assert.Equal(asked, SAPbouiCOM.Person.MessageBoxes.Count)
    End Sub

    <Fact>
    Public Sub TheGridsContextMenuAddsAndRemovesLines()
        Dim uid = View.UniqueID
        VM.ResetBindings()
        ' The same view open twice: only the form that was right-clicked gets the line.
        Dim other As New OrderForm, otherModel As New OrderModel, otherVM As New ViewModelBase
        other.Show()
        otherVM.Init(other, otherModel, other.btnOK)
        otherVM.AddBinding("grdLines", "Lines", Sub() otherModel.Lines.Add(New LineModel With {.Code = "outro"}))
        ' Only the grid gets the context menu entries; a text box shows none.
        Assert.Empty(SAPbouiCOM.Person.RightClick(uid, "txtDescription"))
        Dim shown = SAPbouiCOM.Person.RightClick(uid, "grdLines", "Adicionar nova linha")
        Assert.Equal({"Adicionar nova linha", "Remover linha(s) selecionada(s)"}, shown)
        Assert.Equal({"A1", "A2", "novo"}, Cells("Code"))
        ' The add entry ran only the first view model's lambda.
        Assert.Empty(otherModel.Lines)
        otherVM.Dispose()
        other.SBOForm.Close()
        ' Menu ids combine the form id, the grid name and a suffix; no such entry remains
        ' registered for this form at this point.
        Assert.Throws(Of Runtime.InteropServices.COMException)(Function() ApplicationAdapter.GetApplication().Menus.Item(uid & "$$grdLines$$A"))

        SAPbouiCOM.Person.RightClick(uid, "grdLines", "Remover linha(s) selecionada(s)")
        ' With no row selected nothing is removed and the status bar says so.
        Assert.Equal("Nenhuma linha selecionada para exclusão.", SAPbouiCOM.Person.StatusBar)
        Assert.Equal(3, Model.Lines.Count)
        ' Rows 2 and 0 hold novo and A1, so only A2 is left in both model and grid.
        SAPbouiCOM.Person.SelectRows(uid, "grdLines", 2, 0)
        SAPbouiCOM.Person.RightClick(uid, "grdLines", "Remover linha(s) selecionada(s)")
        Assert.Equal({"A2"}, Model.Lines.Select(Function(l) l.Code))
        Assert.Equal({"A2"}, Cells("Code"))
    End Sub

    <Fact>
    Public Sub FindAndAddMenusSetTheModeOfTheActiveForm()
        Dim raisedIn As New List(Of String)
        ' Each handler records the mode at the time it runs, showing the events are raised before
        ' the mode changes.
        AddHandler VM.OnSetupSearch, Sub() raisedIn.Add("search " & View.SBOForm.Mode.ToString)
        AddHandler VM.OnSetupAdd, Sub() raisedIn.Add("add " & View.SBOForm.Mode.ToString)
        VM.ResetBindings()
        ' Per the checks below, menu 1281 gives find mode and 1282 gives OK mode.
        SAPbouiCOM.Person.ChooseMenu("1281")
        Assert.Equal(SAPbouiCOM.BoFormMode.fm_FIND_MODE, View.SBOForm.Mode)
        Assert.Equal("Pesquisar", Item(Of SAPbouiCOM.IButton)("btnOK").Caption)
        Assert.Equal("Pedido (status: modo pesquisa)", View.SBOForm.Title)
        SAPbouiCOM.Person.ChooseMenu("1282")
        Assert.Equal(SAPbouiCOM.BoFormMode.fm_OK_MODE, View.SBOForm.Mode)
        Assert.Equal("OK", Item(Of SAPbouiCOM.IButton)("btnOK").Caption)
        Assert.Equal({"search fm_OK_MODE", "add fm_FIND_MODE"}, raisedIn)

        ' With another form active, the menu leaves this form's mode alone and raises no event.
        Dim other As New OrderForm
        other.Show()
        Try
            SAPbouiCOM.Person.ChooseMenu("1281")
            Assert.Equal(SAPbouiCOM.BoFormMode.fm_OK_MODE, View.SBOForm.Mode)
            Assert.Equal(2, raisedIn.Count)
        Finally
            other.SBOForm.Close()
        End Try
    End Sub

End Class
