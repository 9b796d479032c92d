''' <summary>
''' Tabs A, B and C at 10,20, sized 350 x 200; tab A holds an edit text, tab B a nested control
''' with tabs N1 (holding a button) and N2. The designer selects C above and N2 below.
''' </summary>
Public Class TabsForm
    Inherits FormAdapter
    ''' <summary>
    ''' Friend so the event test can handle this folder's item presses.
    ''' </summary>
    Friend fld As New FolderAdapter With {.Name = "fld", .Location = New Point(10, 20), .Size = New Size(350, 200)}
    Public ReadOnly Pressed As New List(Of String)
    Public Sub New()
        MyBase.New()
        Dim fldN As New FolderAdapter With {.Name = "fldN", .Location = New Point(5, 6), .Size = New Size(300, 120)}
        fld.TabPages.Add("tabA", "A")
        fld.TabPages.Add("tabB", "B")
        fld.TabPages.Add("tabC", "C")
        fldN.TabPages.Add("tabN1", "N1")
        fldN.TabPages.Add("tabN2", "N2")
        fld.TabPages("tabA").Controls.Add(New EditTextAdapter With {.Name = "txtA", .Location = New Point(5, 6)})
        fld.TabPages("tabB").Controls.Add(fldN)
        fldN.TabPages("tabN1").Controls.Add(New ButtonAdapter With {.Name = "btnN", .Location = New Point(3, 4)})
        ' Index 2 selects tab C, so the form opens on C's pane, 6667. Nested index 1 selects N2,
        ' which shows whenever B's pane does.
        fld.SelectedIndex = 2
        fldN.SelectedIndex = 1
        Controls.Add(fld)
        Name = "TabsForm"
        Title = "Tabs"
        Size = New Size(400, 300)
        Cacheable = False
        [WithEvents] = True
    End Sub
End Class

Public Class FolderAdapterTests
    Private Shared ReadOnly Tabs As String() = {"tabA", "tabB", "tabC", "tabN1", "tabN2"}

    Private Shared Function Folder(f As FormAdapter, uid As String) As SAPbouiCOM.IFolder
        Return f.SBOForm.Items.Item(uid).Specific
    End Function

    <Fact>
    Public Sub TabsBecomeFoldersOnTheirPanesWithChildrenAtThePanelOffset()
        Dim f As New TabsForm
        f.Show()
        Dim items = f.SBOForm.Items
        Dim types = Tabs.Concat({"fldRC", "fldNRC"}).Select(Function(uid) items.Item(uid).Type.ToString()).ToList()
        Dim panes = Tabs.Select(Function(uid) Folder(f, uid).Pane).ToList()
        Dim rc = items.Item("fldRC"), rcN = items.Item("fldNRC"), txtA = items.Item("txtA"), btnN = items.Item("btnN")
        Dim borders = {rc.Left, rc.Top, rc.Width, rc.Height, rc.FromPane, rc.ToPane, rcN.FromPane, rcN.ToPane}
        Dim tabB = {items.Item("tabB").Left, items.Item("tabB").Top, items.Item("tabB").Width, items.Item("tabN2").Left, items.Item("tabN2").Top}
        Dim children = {txtA.Left, txtA.Top, txtA.FromPane, txtA.ToPane, btnN.Left, btnN.Top, btnN.FromPane, btnN.ToPane}
        Dim selected = Tabs.Select(Function(uid) Folder(f, uid).Selected).ToList()
        Dim paneLevel = f.SBOForm.PaneLevel
        f.SBOForm.Close()
        Assert.Equal({"it_FOLDER", "it_FOLDER", "it_FOLDER", "it_FOLDER", "it_FOLDER", "it_RECTANGLE", "it_RECTANGLE"}, types)
        ' Top-level tabs take panes 1, 3334 and 6667, which are 3333 apart. Nested tabs fall
        ' inside B's range: N1 gets 3335 and N2 gets 5001, which are 1666 apart.
        Assert.Equal({1, 3334, 6667, 3335, 5001}, panes)
        ' The border spans panes 1 to 9998, and the nested border spans 3335 to 6665, inside B's
        ' range. The border sits 19 below the folder top (20 + 19 = 39) and is 8 narrower and 25
        ' shorter than the 350 x 200 design.
        Assert.Equal({10, 39, 342, 175, 1, 9998, 3335, 6665}, borders)
        Assert.Equal({110, 20, 100, 144, 45}, tabB)
        ' Children sit at their Location plus a panel offset of border left + 4 and border top.
        ' txtA at 5,6 lands at 10 + 4 + 5 = 19 and 39 + 6 = 45. btnN at 3,4 in the nested panel
        ' lands at 19 + 4 + 3 = 26 and 45 + 19 + 4 = 68. Each child shows only on its own tab's
        ' pane.
        Assert.Equal({19, 45, 1, 1, 26, 68, 3335, 3335}, children)
        Assert.Equal({False, False, True, False, False}, selected)
        Assert.Equal(6667, paneLevel)
    End Sub

    <Fact>
    Public Sub PressingATabShowsItsPaneAndTheNestedSelectedTabUnlessCancelled()
        Dim f As New TabsForm
        ' Logs both passes of every tab press on fld, and cancels tab A in its before pass. That
        ' cancel must keep A unselected and its pane hidden.
        AddHandler f.fld.et_ITEM_PRESSED, Sub(uid As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef bubble As Boolean)
                                              f.Pressed.Add(pVal.ItemUID & ":" & pVal.BeforeAction)
                                              If pVal.ItemUID = "tabA" Then bubble = False
                                          End Sub
        f.Show()
        SAPbouiCOM.Person.Click(f.UniqueID, "tabB")
        Dim afterB = f.SBOForm.PaneLevel
        SAPbouiCOM.Person.Click(f.UniqueID, "tabA")
        Dim afterA = f.SBOForm.PaneLevel
        Dim selected = Tabs.Select(Function(uid) Folder(f, uid).Selected).ToList()
        f.SBOForm.Close()
        ' Closing the form releases the folder adapter's application reference.
        Assert.Null(f.fld.SBOApplication)
        ' Pressing B shows the pane of B's selected nested tab N2 (5001), not B's own 3334. The
        ' cancelled press on A leaves the form on that pane.
        Assert.Equal(5001, afterB)
        Assert.Equal(5001, afterA)
        Assert.Equal({False, True, False, False, True}, selected)
        ' C's two entries come from the press made as the form loads with C selected. A has only a
        ' before entry because the cancel stops the after pass.
        Assert.Equal({"tabC:True", "tabC:False", "tabB:True", "tabB:False", "tabA:True"}, f.Pressed)
    End Sub
End Class
