''' <summary>
''' One control of each kind with events on (the folder with one tab, "tabF", pressed as it
''' loads), plus a disabled edit text and combo box. Every adapter event raised in a before pass
''' is logged as "control:event".
''' </summary>
Public Class ItemsForm
    Inherits FormAdapter
    ''' <summary>
    ''' Kept as fields so tests can add valid values to the combos.
    ''' </summary>
    Friend cmb, cmbOff As ComboBoxAdapter
    Public ReadOnly Log As New List(Of String)
    Public Sub New()
        MyBase.New()
        cmb = New ComboBoxAdapter With {.Name = "cmb", .WithEvents = True}
        ' The disabled controls still have events on, so any event they raised would show up in
        ' the log.
        cmbOff = New ComboBoxAdapter With {.Name = "cmbOff", .WithEvents = True, .Enabled = False}
        ' The single tab is pressed as the form loads, which produces the first log entry.
        Dim fld As New FolderAdapter With {.Name = "fld"}
        fld.TabPages.Add("tabF", "F")
        Controls.AddRange({New EditTextAdapter With {.Name = "txt", .WithEvents = True},
                           New EditTextAdapter With {.Name = "txtOff", .WithEvents = True, .Enabled = False},
                           cmb, cmbOff,
                           New ButtonAdapter With {.Name = "btn", .WithEvents = True},
                           New CheckBoxAdapter With {.Name = "chk", .WithEvents = True},
                           New StaticTextAdapter With {.Name = "lbl", .WithEvents = True},
                           New GridAdapter With {.Name = "grd", .WithEvents = True}, fld})
        For Each c As Control In Controls
            Dim control = c.Name
            ' Every event whose handler type is SBOItemEvent gets a handler. Each handler keeps
            ' its own control and event name and logs only the before pass, so each event appears
            ' once.
            For Each ev In c.GetType().GetEvents().Where(Function(e) e.EventHandlerType Is GetType(ApplicationAdapter.SBOItemEvent))
                ev.AddEventHandler(c, New ApplicationAdapter.SBOItemEvent(
                    Sub(uid As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef bubble As Boolean)
                        If pVal.BeforeAction Then Log.Add(control & ":" & ev.Name)
                    End Sub))
            Next
        Next
        Name = "ItemsForm"
        Title = "Items"
        Size = New Size(400, 300)
        [WithEvents] = True
    End Sub
End Class

''' <summary>An edit text and a combo box that show the search icon on focus, and a plain field.</summary>
Public Class SearchForm
    Inherits FormAdapter
    Public ReadOnly Log As New List(Of String)
    Public Sub New()
        MyBase.New()
        ' The icon is a separate item whose id is the field's name plus "SI".
        Dim txtS As New EditTextAdapter With {.Name = "txtS", .WithEvents = True, .ShowSearchIconOnGotFocus = True, .Location = New Point(10, 10)}
        Dim cmbS As New ComboBoxAdapter With {.Name = "cmbS", .WithEvents = True, .ShowSearchIconOnGotFocus = True, .Location = New Point(10, 40)}
        Controls.AddRange({txtS, cmbS, New EditTextAdapter With {.Name = "txtNext", .Location = New Point(10, 70)}})
        AddHandler txtS.et_SEARCH_CLICK, AddressOf SearchClick
        AddHandler cmbS.et_SEARCH_CLICK, AddressOf SearchClick
        Name = "SearchForm"
        Title = "Search"
        Size = New Size(300, 200)
        [WithEvents] = True
    End Sub
    ''' <summary>
    ''' ItemUID here is the icon's id, not the field's.
    ''' </summary>
    Private Sub SearchClick(uid As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef bubble As Boolean)
        If pVal.BeforeAction Then Log.Add(pVal.ItemUID)
    End Sub
End Class

Public Class ItemEventsTests
    Private Shared Sub ActOnEveryControl(uid As String)
        ' Choose needs "One" among cmb's valid values.
        CType(Client.Forms.Item(uid).Items.Item("cmb").Specific, SAPbouiCOM.IComboBox).ValidValues.Add("1", "One")
        SAPbouiCOM.Person.Click(uid, "txt")
        SAPbouiCOM.Person.Choose(uid, "cmb", "One")
        SAPbouiCOM.Person.Click(uid, "btn")
        SAPbouiCOM.Person.Click(uid, "chk")
        SAPbouiCOM.Person.Click(uid, "lbl")
        SAPbouiCOM.Person.DoubleClickRow(uid, "grd", 0)
        SAPbouiCOM.Person.Click(uid, "tabF")
    End Sub

    <Fact>
    Public Sub ItemEventsReachOnlyTheirOwnFormAndItem()
        Dim f1 As New ItemsForm, f2 As New ItemsForm
        f1.Show()
        f2.Show()
        ActOnEveryControl(f1.UniqueID)
        ActOnEveryControl(f2.UniqueID)
        f1.SBOForm.Close()
        f2.SBOForm.Close()
        ' Choosing in cmb logs got focus and then combo select. The check box logs only item
        ' pressed, while the button logs both click and item pressed.
        Dim expected = {"fld:et_ITEM_PRESSED", "txt:et_CLICK", "cmb:et_GOT_FOCUS", "cmb:et_COMBO_SELECT", "btn:et_CLICK", "btn:et_ITEM_PRESSED",
                        "chk:et_ITEM_PRESSED", "lbl:et_CLICK", "grd:et_CLICK", "grd:et_DOUBLE_CLICK", "fld:et_ITEM_PRESSED"}
        Assert.Equal(expected, f1.Log)
        ' Both forms share the form type "ItemsForm" and the same item ids, so matching logs show
        ' each event reached only its own form.
        Assert.Equal(expected, f2.Log)
    End Sub

    <Fact>
    Public Sub DisposingTheFormAsAnyDisposableReleasesItAndEveryControl()
        Dim f As New ItemsForm
        f.Show()
        Dim uid = f.UniqueID, count = ApplicationAdapter.FormCount
        f.Log.Clear()
        ' Disposing through IDisposable while the form is still open must detach every control
        ' from its item events.
        DirectCast(f, IDisposable).Dispose()
        ActOnEveryControl(uid)
        SAPbouiCOM.Person.Close(uid)
        Assert.Empty(f.Log)
        ' Closing the form after Dispose must not count it down a second time.
        Assert.Equal(count - 1, ApplicationAdapter.FormCount)
    End Sub

    <Fact>
    Public Sub DisabledEditTextAndComboBoxRaiseNone()
        Dim f As New ItemsForm
        f.Show()
        f.Log.Clear()
        f.cmbOff.ValidValues.Add("1", "One")
        SAPbouiCOM.Person.Type(f.UniqueID, "txtOff", "x")
        SAPbouiCOM.Person.Choose(f.UniqueID, "cmbOff", "One")
        SAPbouiCOM.Person.Click(f.UniqueID, "cmbOff")
        f.SBOForm.Close()
        ' Typing, choosing and clicking on disabled controls raise no adapter event.
        Assert.Empty(f.Log)
    End Sub

    <Theory>
    <InlineData("txtS", 12)>
    <InlineData("cmbS", 42)>
    Public Sub SearchIconShowsOnFocusHidesOnLeaveAndRaisesClick(field As String, top As Integer)
        Dim f As New SearchForm
        f.Show()
        SAPbouiCOM.Person.Focus(f.UniqueID, field)
        Dim icon = f.SBOForm.Items.Item(field & "SI")
        Dim shown = {icon.Visible, icon.Left, icon.Top, icon.Width, icon.Height}
        Dim picture = DirectCast(icon.Specific, SAPbouiCOM.PictureBox).Picture
        SAPbouiCOM.Person.Focus(f.UniqueID, "txtNext")
        Dim visibleAfterLeave = icon.Visible
        SAPbouiCOM.Person.Click(f.UniqueID, field & "SI")
        f.SBOForm.Close()
        ' The icon is 10 x 10 at left 92, two below the field's top: txtS at 10 gives 12, and cmbS
        ' at 40 gives 42.
        Assert.Equal({True, 92, top, 10, 10}, shown)
        Assert.EndsWith("\Search.png", picture)
        ' Moving focus to another field hides the icon again.
        Assert.False(visibleAfterLeave)
        ' Clicking the icon raises et_SEARCH_CLICK on the field's adapter, carrying the icon's id.
        Assert.Equal({field & "SI"}, f.Log)
    End Sub

    <Fact>
    Public Sub AComboBoxSearchIconAnswersOnlyItsOwnForm()
        Dim f1 As New SearchForm, f2 As New SearchForm
        f1.Show()
        f2.Show()
        ' Both forms have an icon "cmbSSI", and f2's is shown first, yet the click on f1's icon
        ' must reach only f1.
        SAPbouiCOM.Person.Focus(f2.UniqueID, "cmbS")
        SAPbouiCOM.Person.Focus(f1.UniqueID, "cmbS")
        SAPbouiCOM.Person.Click(f1.UniqueID, "cmbSSI")
        f1.SBOForm.Close()
        f2.SBOForm.Close()
        Assert.Equal({"cmbSSI"}, f1.Log)
        ' f2 receives nothing.
        Assert.Empty(f2.Log)
    End Sub
End Class
