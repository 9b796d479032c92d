''' <summary>A 300 x 200 form holding one docked control.</summary>
Public Class DockForm
    Inherits FormAdapter
    ''' <summary>
    ''' Cacheable is off, so each case builds its layout from this designer. Otherwise it could
    ''' reuse a layout that an earlier case with a different dock cached under the same form name.
    ''' </summary>
    Public Sub New(formName As String, child As Control)
        MyBase.New()
        Controls.Add(child)
        Name = formName
        Title = formName
        Size = New Size(300, 200)
        Cacheable = False
        [WithEvents] = True
    End Sub
End Class

Public Class DockingTests
    <Theory>
    <InlineData(DockStyle.Top, 0, 14)>
    <InlineData(DockStyle.Bottom, 360, 14)>
    <InlineData(DockStyle.Fill, 0, 374)>
    Public Sub DockedEditTextIsLaidOutAgainAfterResize(dock As DockStyle, top As Integer, height As Integer)
        ' After the resize to 500 x 400 the usable area is 500 wide and 374 high. Docked top, the
        ' edit keeps its height of 14 at top 0; docked bottom, it sits at 360 so that it ends at
        ' 374; filling, it takes all 374.
        Dim f As New DockForm("DockedEditForm", New EditTextAdapter With {.Name = "txtDock", .Dock = dock})
        f.Show()
        SAPbouiCOM.Person.Resize(f.UniqueID, 500, 400)
        Dim item = f.SBOForm.Items.Item("txtDock")
        Dim layout = {item.Top, item.Left, item.Width, item.Height}
        f.SBOForm.Close()
        Assert.Equal({top, 0, 500, height}, layout)
    End Sub

    <Theory>
    <InlineData(DockStyle.Top, 492, 75)>
    <InlineData(DockStyle.Left, 192, 353)>
    <InlineData(DockStyle.Fill, 492, 353)>
    Public Sub DockedFolderIsLaidOutAgainAfterResize(dock As DockStyle, width As Integer, height As Integer)
        ' Against the 500 x 400 resize the tabs stay at 0,0, and the border item "fldDockRC"
        ' starts 19 down, below the tab row. The border is 8 narrower than the docked width: 492
        ' across the form, and 192 when docked left at its designed width of 200.
        Dim fld As New FolderAdapter With {.Name = "fldDock", .Size = New Size(200, 100), .Dock = dock}
        fld.TabPages.Add("tabDock1", "One")
        fld.TabPages.Add("tabDock2", "Two")
        Dim f As New DockForm("DockedFolderForm", fld)
        f.Show()
        SAPbouiCOM.Person.Resize(f.UniqueID, 500, 400)
        Dim first = f.SBOForm.Items.Item("tabDock1"), border = f.SBOForm.Items.Item("fldDockRC")
        Dim layout = {first.Top, first.Left, border.Top, border.Left, border.Width, border.Height}
        f.SBOForm.Close()
        Assert.Equal({0, 0, 19, 0, width, height}, layout)
    End Sub
End Class
