' Mirrors a Windows Forms tab control onto a SAP Business One form as folder items with a
' surrounding rectangle, then passes each control on every tab to its own LoadControlSBOByPanel.
' Each tab gets its own block of pane numbers cut from the range the adapter receives. A nested
' FolderAdapter on a tab receives that tab's block, so every level of nesting splits the range
' again. At run time the application's item events drive selection: pressing a folder sets the
' form's pane level and presses the remembered tab of each nested folder, which repeats down the
' levels. Form resize events move the folders and border according to Dock.
Imports Microsoft.VisualBasic
Imports B1.Forms.Adapters.ApplicationAdapter
Imports System.ComponentModel
Imports System.Security.Permissions

Namespace Adapters
''' <summary>
''' Makes et_ITEM_PRESSED the event the Windows Forms designer opens when the control is
''' double-clicked.
''' </summary>
<DefaultEvent("et_ITEM_PRESSED")> _
Public Class FolderAdapter
    Inherits System.Windows.Forms.TabControl
#Region "Private Variables"
    ''' <summary>
    ''' The SBO form that receives the folders; it is set by either load method before any item is
    ''' created.
    ''' </summary>
    Private _Form As SAPbouiCOM.IForm
    ''' <summary>
    ''' Declared WithEvents so that assigning it in a load method hooks _SBOApplication_ItemEvent.
    ''' Every instance, nested ones included, therefore gets every item event of the application and
    ''' must filter by form.
    ''' </summary>
    Private WithEvents _SBOApplication As SAPbouiCOM.Application
    ''' <summary>
    ''' Offsets added to this control's own Top and Left when it sits inside a parent folder's tab;
    ''' they stay zero for a top-level adapter.
    ''' </summary>
    Private _InitTop As Integer
    Private _InitLeft As Integer

    ''' <summary>
    ''' Rectangle item named after the control with "RC" appended; it is exposed as SBOItem and
    ''' moved by ResizeTabControl.
    ''' </summary>
    Private _Border As SAPbouiCOM.Item
    ''' <summary>
    ''' Upper pane bound for a top-level adapter. PressFirst uses the pair 0 and _MaxToPane to
    ''' recognise a top-level instance.
    ''' </summary>
    Private _MaxToPane As Integer = 9999
    Private _ParentFromPane As Integer = 0
    ''' <summary>
    ''' Field initializers run in order, so this starts at 9999 unless LoadControlSBOByPanel
    ''' overwrites it.
    ''' </summary>
    Private _ParentToPane As Integer = _MaxToPane
    ''' <summary>
    ''' Lazily built pane blocks, one per tab page and indexed like TabPages; it is cached after the
    ''' first GetFromToPane call.
    ''' </summary>
    Private _FromToPane As List(Of FromToPane)
    ''' <summary>
    ''' Filled in reverse tab order by CreateFolderByTabs, so index 0 is the last tab page.
    ''' </summary>
    Private _SBOFolders As List(Of SAPbouiCOM.IFolder)
    ''' <summary>
    ''' Holds the SBO items in the same reverse order as _SBOFolders; ResizeTabControl relies on the
    ''' last entry being the first tab page.
    ''' </summary>
    Private _SBOItems As List(Of Object)
    ''' <summary>
    ''' One tab's pane block: FromPane is the folder's own pane and ToPane is the last pane handed
    ''' on to nested folders.
    ''' </summary>
    Private Class FromToPane
        Public Property Index() As Integer
        Public Property FromPane() As Integer
        Public Property ToPane() As Integer
    End Class

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Top-level entry point: it keeps the default pane range 0 to 9999 and zero offsets. The
    ''' application is assigned before CreateFolderByTabs, so the click that PressFirst makes is
    ''' already seen by this instance's event handler.
    ''' </summary>
    Public Sub LoadControlSBO(ByVal SBOForm As SAPbouiCOM.IForm)
        _SBOApplication = GetApplication()
        _Form = SBOForm
        CreateFolderByTabs()
        RegisterToRecycle(Me, _Form.UniqueID)
    End Sub

    ''' <summary>
    ''' Entry point used by a parent FolderAdapter through reflection. The pane range and offsets
    ''' must be stored before CreateFolderByTabs, because GetFromToPane caches its blocks on the
    ''' first call.
    ''' </summary>
    Public Sub LoadControlSBOByPanel(ByVal SBOForm As SAPbouiCOM.IForm, ByVal ParentFromPane As Integer, ByVal ParentToPane As Integer, ByVal InitLeft As Integer, ByVal InitTop As Integer)
        _ParentFromPane = ParentFromPane
        _ParentToPane = ParentToPane
        _InitLeft = InitLeft
        _InitTop = InitTop
        _SBOApplication = GetApplication()
        _Form = SBOForm
        CreateFolderByTabs()
        RegisterToRecycle(Me, _Form.UniqueID)
    End Sub

    ''' <summary>
    ''' Builds or reuses one SBO folder per tab page, wires its pane and grouping, and loads the
    ''' tab's child controls. It then lays out newly created folders side by side and clicks the
    ''' selected tab.
    ''' </summary>
    Private Sub CreateFolderByTabs()
        _SBOFolders = New List(Of SAPbouiCOM.IFolder)
        _SBOItems = New List(Of Object)()

        ' All folders of this control bind to one shared user data source whose name is derived
        ' from the control's Name.
        Dim DSName As String = String.Format("DS{0}", Name)
        CreateTabsDS(DSName)
        CreateBorderTabControl()

        Dim FoldersCreated As Boolean = True

        ' Tabs are walked from last to first so that the tab at i+1 already exists when GroupWith
        ' is called on tab i.
        For i = TabPages.Count - 1 To 0 Step -1
            Dim aTab As TabPage = TabPages.Item(i)
            Dim SBOTab = GetItem(_Form, aTab.Name)
            ' GetItem returning Nothing means the folder is not on the form yet; one such tab is
            ' enough to trigger the full relayout below.
            If SBOTab Is Nothing Then
                FoldersCreated = False
                Dim NewItem As SAPbouiCOM.IItem = _Form.Items.Add(aTab.Name, SAPbouiCOM.BoFormItemTypes.it_FOLDER)
                NewItem.Visible = True
                NewItem.Enabled = True
                NewItem.DisplayDesc = True
                NewItem.Description = aTab.ToolTipText
                NewItem.Top = Top + _InitTop
                NewItem.Height = aTab.Height
                ' Width is split evenly after reserving 50. For example, Width 650 with 3 tabs
                ' gives 200 per folder, and Visual Basic rounds the fractional result when it is
                ' stored as an Integer.
                NewItem.Width = (Width - 50) / If(TabPages.Count = 0, 1, TabPages.Count)
                NewItem.FromPane = _ParentFromPane
                NewItem.ToPane = _ParentToPane


                Dim aFolder As SAPbouiCOM.IFolder = NewItem.Specific
                aFolder.Caption = aTab.Text
                aFolder.DataBind.SetBound(True, "", DSName)
                ' The folder's pane is the first pane of its block. With the default range and 3
                ' tabs these are panes 1, 3334 and 6667.
                aFolder.Pane = GetFromToPane()(i).FromPane()
                ' Only the tab currently selected in the designer is marked for automatic pane
                ' selection.
                aFolder.AutoPaneSelection = (SelectedTab.Name = aTab.Name)
                If i <> TabPages.Count - 1 Then
                    aFolder.GroupWith(TabPages(i + 1).Name)
                End If
                ' Children are placed on the folder's pane, and nested folders receive this tab's
                ' whole block to subdivide.
                LoadControls(aTab, aFolder.Pane, GetFromToPane()(i).FromPane(), GetFromToPane()(i).ToPane())
                _SBOFolders.Add(aFolder)
                _SBOItems.Add(NewItem)
            Else
                Dim aItem As SAPbouiCOM.Item = SBOTab
                Dim aFolder As SAPbouiCOM.IFolder = aItem.Specific
                aFolder.Pane = GetFromToPane()(i).FromPane
                LoadControls(aTab, aFolder.Pane, GetFromToPane()(i).FromPane(), GetFromToPane()(i).ToPane())
                _SBOFolders.Add(aFolder)
                _SBOItems.Add(aItem)
            End If
        Next

        ' Runs only when at least one folder was created. With no tab pages the loop never clears
        ' the flag, so the division by TabPages.Count below is not reached.
        If Not FoldersCreated Then
            ' Folders are placed left to right in TabPages order starting at the control's left
            ' edge, each NewWidth wide. For example, 200 each gives offsets 0, 200 and 400.
            Dim NewLeft As Integer = Left + _InitLeft
            Dim NewWidth As Integer = (Width - 50) / TabPages.Count
            For i = 0 To TabPages.Count - 1
                SBOForm.Items.Item(TabPages(i).Name).Left = NewLeft
                SBOForm.Items.Item(TabPages(i).Name).Width = NewWidth
                NewLeft += NewWidth
            Next
            ResizeTabControl()
        End If
        ' Called on every load, but it acts only for a top-level adapter.
        PressFirst()
    End Sub

    ''' <summary>
    ''' Adds the one-character shared data source that the folders bind to. Any exception from Add
    ''' is swallowed, so loading continues if the source cannot be added, for example when the form
    ''' is loaded again.
    ''' </summary>
    Private Sub CreateTabsDS(ByVal TabsDs As String)
        Try
            _Form.DataSources.UserDataSources.Add(TabsDs, SAPbouiCOM.BoDataType.dt_SHORT_TEXT, 1)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Creates the border rectangle below the tab strip or reuses the existing one. In both cases
    ''' its pane range is reset to span from the first tab's FromPane to one below the last tab's
    ''' ToPane.
    ''' </summary>
    Private Sub CreateBorderTabControl()
        Dim BorderUID As String = String.Format("{0}RC", Name)
        Dim SBOBorder = GetItem(_Form, BorderUID)
        If SBOBorder Is Nothing Then
            _Border = _Form.Items.Add(BorderUID, SAPbouiCOM.BoFormItemTypes.it_RECTANGLE)
            _Border.Left = Left + _InitLeft
            _Border.Width = Width - 8
            ' The rectangle starts 19 below the control's top, matching the 19 used for child
            ' controls in LoadControls.
            _Border.Top = Top + _InitTop + 19
            _Border.Height = Height - 25
            _Border.FromPane = GetFromToPane()(0).FromPane()
            ' With the default range and 3 tabs the last block ends at 9999, so the border's
            ' ToPane is 9998.
            _Border.ToPane = GetFromToPane()(TabPages.Count - 1).ToPane() - 1
        Else
            _Border = SBOBorder
            _Border.FromPane = GetFromToPane()(0).FromPane()
            _Border.ToPane = GetFromToPane()(TabPages.Count - 1).ToPane() - 1
        End If
    End Sub

    ''' <summary>
    ''' Calls LoadControlSBOByPanel through reflection on every control of the tab, in three passes.
    ''' Edit texts and combo boxes go first, then nested FolderAdapters, then all other controls.
    ''' Type matching is exact, so a subclass of these adapters falls into the last pass. Each
    ''' control must expose a public method with that name and a matching parameter list, or the
    ''' Invoke call fails.
    ''' </summary>
    Private Sub LoadControls(TabPage As TabPage, CurrentPane As Integer, ParentFromPane As Integer, ParentToPane As Integer)
        If TabPage.Controls IsNot Nothing Then
            Dim aControls = ((From c In TabPage.Controls.Cast(Of Object)()
                                            Where (c.GetType().Equals(GetType(EditTextAdapter)) OrElse c.GetType().Equals(GetType(ComboBoxAdapter)))))
            For Each Item In aControls
                ' Edit and combo adapters get the current pane plus an origin offset 4 right of
                ' and 19 below this control.
                Item.GetType().GetMethod("LoadControlSBOByPanel").Invoke(Item, New Object() {SBOForm, CurrentPane, Left + _InitLeft + 4, Top + _InitTop + 19})
            Next

            Dim aFolders = ((From c In TabPage.Controls.Cast(Of Object)()
                                            Where (c.GetType().Equals(GetType(FolderAdapter)))))
            If aFolders.Count > 0 Then
                For Each Item In aFolders
                    ' Nested folders get five arguments: the tab's pane block in place of a single
                    ' pane, then the same origin offsets.
                    Item.GetType().GetMethod("LoadControlSBOByPanel").Invoke(Item, New Object() {SBOForm, ParentFromPane, ParentToPane, Left + _InitLeft + 4, Top + _InitTop + 19})
                Next
            End If

            Dim otherControls = ((From c In TabPage.Controls.Cast(Of Object)()
                                            Where (Not c.GetType().Equals(GetType(EditTextAdapter)) AndAlso
                                             Not c.GetType().Equals(GetType(ComboBoxAdapter)) AndAlso
                                             Not c.GetType().Equals(GetType(FolderAdapter)))))
            For Each Item In otherControls
                Item.GetType().GetMethod("LoadControlSBOByPanel").Invoke(Item, New Object() {SBOForm, CurrentPane, Left + _InitLeft + 4, Top + _InitTop + 19})
            Next
        End If
    End Sub

    ''' <summary>
    ''' Splits the parent pane range evenly among the tab pages, starting one above ParentFromPane.
    ''' For a nested adapter with range 1 to 3333 and 2 tabs, PaneSize is floor(3332 / 2) = 1666,
    ''' giving blocks 2 to 1667 and 1668 to 3333.
    ''' </summary>
    Private Function GetFromToPane() As List(Of FromToPane)
        If _FromToPane Is Nothing Then
            _FromToPane = New List(Of FromToPane)()
            ' Zero tab pages are treated as one to avoid division by zero, though the loop below
            ' then adds nothing.
            Dim PaneSize = CInt(Math.Floor((_ParentToPane - _ParentFromPane) / If(TabPages.Count = 0, 1, TabPages.Count)))
            Dim LastPane = _ParentFromPane + 1
            For i = 0 To TabPages.Count - 1
                _FromToPane.Add(New FromToPane() With {.Index = i, .FromPane = LastPane, .ToPane = PaneSize + LastPane - 1})
                LastPane += PaneSize
            Next
        End If
        Return _FromToPane
    End Function
#End Region

#Region "SBO Form"
    <Category("SBO Item"), Description("Propriedade do SBO Item")>
    Public ReadOnly Property SBOApplication As SAPbouiCOM.Application
        Get
            Return _SBOApplication
        End Get
    End Property

    <Category("SBO Item"), Description("Propriedade do SBO Item")>
    Public ReadOnly Property SBOForm As SAPbouiCOM.IForm
        Get
            Return Me._Form
        End Get
    End Property
#End Region
#Region "SBO Items"
    <Category("SBO Item"), Description("Propriedade do SBO Item")>
    Public ReadOnly Property SBOItem As SAPbouiCOM.IItem
        Get
            Return Me._Border
        End Get
    End Property
    <Category("SBO Item"), Description("Propriedade do SBO Item")>
    Public ReadOnly Property SBOFolders As List(Of SAPbouiCOM.IFolder)
        Get
            Return Me._SBOFolders
        End Get
    End Property
    <Category("SBO Item"), Description("Propriedade do SBO Item")>
    Public ReadOnly Property SBOItems As List(Of Object)
        Get
            Return Me._SBOItems
        End Get
    End Property

    <Category("SBO Item"), Description("Propriedade do SBO Item")>
    Public Shadows Property Size As Size
        Get
            Return MyBase.Size
        End Get
        Set(value As Size)
            MyBase.Size = value
        End Set
    End Property
    <Category("SBO Item"), Description("Propriedade do SBO Item")>
    Public Shadows Property Location As Point
        Get
            Return MyBase.Location
        End Get
        Set(value As Point)
            MyBase.Location = value
        End Set
    End Property
    <Category("SBO Item"), Description("Propriedade do SBO Item")>
    Public Shadows Property Dock As DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(value As DockStyle)
            MyBase.Dock = value
        End Set
    End Property
#End Region

#Region "SBO Events"
    <Category("SBO Event"), Description("Evento do SBO Folder")> _
    Public Event et_ITEM_PRESSED As ApplicationAdapter.SBOItemEvent

    ''' <summary>
    ''' Handles events only for this adapter's form. An item press matches only when the item UID is
    ''' the name of one of this control's tab pages, because TabPages returns Nothing for an unknown
    ''' key.
    ''' </summary>
    Private Sub _SBOApplication_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplication.ItemEvent
        If FormUID = SBOForm.UniqueID Then
            If pVal.EventType = SAPbouiCOM.BoEventTypes.et_ITEM_PRESSED AndAlso TabPages(pVal.ItemUID) IsNot Nothing Then
                ' Pane changes happen only in the after-action phase. The et_ITEM_PRESSED event
                ' below is raised in both phases, and handlers may set BubbleEvent.
                If pVal.ActionSuccess Then
                    Dim aFolder As SAPbouiCOM.IFolder = _SBOApplication.Forms.Item(FormUID).Items.Item(pVal.ItemUID).Specific
                    ' Showing the folder's pane hides items on other panes. PressSelectedChild
                    ' then moves the pane level further down into a nested folder's block.
                    _Form.PaneLevel = aFolder.Pane
                    PressSelectedChild(pVal.ItemUID)
                End If
                RaiseEvent et_ITEM_PRESSED(FormUID, pVal, BubbleEvent)
            End If
            ' After the form has been resized, the folders and border are positioned again
            ' according to Dock.
            If pVal.ActionSuccess AndAlso pVal.EventType = SAPbouiCOM.BoEventTypes.et_FORM_RESIZE Then
                ResizeTabControl()
            End If
        End If
    End Sub
#End Region

#Region "Select child"
    ''' <summary>
    ''' Clicks the selected tab only for a top-level adapter, identified by the default range 0 to
    ''' 9999. That click raises the item event which, through PressSelectedChild, selects nested
    ''' tabs too. Exceptions from the click are ignored.
    ''' </summary>
    Private Sub PressFirst()
        If _ParentFromPane = 0 AndAlso _ParentToPane = _MaxToPane Then
            Try
                SBOForm.Items.Item(SelectedTab.Name).Click(SAPbouiCOM.BoCellClickType.ct_Regular)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Remembers the last pressed tab of this adapter so that a parent can press it again when its
    ''' own tab is pressed.
    ''' </summary>
    Public Property SelectedTabName As String
    ''' <summary>
    ''' Records the pressed tab, then clicks the remembered tab of each nested FolderAdapter on it.
    ''' A nested adapter that has no remembered tab falls back to its designer SelectedTab. Each
    ''' click triggers that nested adapter's own handler, so the selection repeats further down. Any
    ''' exception stops the loop silently.
    ''' </summary>
    Private Sub PressSelectedChild(ItemUID As String)
        Try
            SelectedTabName = ItemUID
            Dim aSelectedTab As TabPage = TabPages(ItemUID)
            Dim items = From c In aSelectedTab.Controls.OfType(Of Object)()
                        Where c.GetType().Equals(GetType(FolderAdapter)) _
                        Select CType(c, FolderAdapter)
            For Each SubFolder In items
                If String.IsNullOrEmpty(SubFolder.SelectedTabName) Then
                    SubFolder.SelectedTabName = SubFolder.SelectedTab.Name
                End If
                If Not String.IsNullOrEmpty(SubFolder.SelectedTabName) Then
                    SBOForm.Items.Item(SubFolder.SelectedTabName).Click(SAPbouiCOM.BoCellClickType.ct_Regular)
                End If
            Next
        Catch
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Acts only for Top, Left and Fill, so the Right and Bottom cases below are never reached. It
    ''' moves the first tab page's folder to the form origin and places the border 19 below it.
    ''' </summary>
    Private Sub ResizeTabControl()
        If Dock = Windows.Forms.DockStyle.Top OrElse Dock = Windows.Forms.DockStyle.Left OrElse Dock = Windows.Forms.DockStyle.Fill Then
            ' Because SBOItems is in reverse tab order, its last entry is the folder for
            ' TabPages(0).
            Dim LastItem As SAPbouiCOM.Item = SBOItems(SBOItems.Count - 1)
            Dim lItemTop As Integer
            Dim lItemLeft As Integer
            Dim lItemWidth As Integer
            Dim lItemHeight As Integer
            Dim lBorderTop As Integer
            Dim lBorderLeft As Integer
            Dim lBorderWidth As Integer
            Dim lBorderHeight As Integer
            Select Case Dock
                ' Top keeps the border's height and stretches its width to the form width minus 8.
                Case DockStyle.Top
                    lItemTop = 0
                    lItemLeft = 0
                    lItemWidth = _Form.Width - 8
                    lItemHeight = _Border.Height

                    lBorderTop = lItemTop + 19
                    lBorderLeft = lItemLeft
                    lBorderWidth = lItemWidth
                    lBorderHeight = lItemHeight

                ' Left keeps the border's width and sets its height to the form height minus 47.
                ' The folder of the last tab page is moved to a left edge equal to that width.
                Case DockStyle.Left
                    lItemTop = 0
                    lItemLeft = 0
                    lItemWidth = _Border.Width
                    lItemHeight = _Form.Height - 47

                    lBorderTop = lItemTop + 19
                    lBorderLeft = lItemLeft
                    lBorderWidth = lItemWidth
                    lBorderHeight = lItemHeight
                    SBOItems(0).Left = lItemWidth
                Case DockStyle.Right
                Case DockStyle.Bottom
                ' Fill uses both form dimensions. For a 600 by 400 form the border gets top 19,
                ' left 0, width 592 and height 353.
                Case DockStyle.Fill
                    lItemTop = 0
                    lItemLeft = 0
                    lItemWidth = _Form.Width - 8
                    lItemHeight = _Form.Height - 47

                    lBorderTop = lItemTop + 19
                    lBorderLeft = lItemLeft
                    lBorderWidth = lItemWidth
                    lBorderHeight = lItemHeight
            End Select
            LastItem.Top = lItemTop
            LastItem.Left = lItemLeft
            _Border.Top = lBorderTop
            _Border.Left = lBorderLeft
            _Border.Width = lBorderWidth
            _Border.Height = lBorderHeight
        End If
    End Sub
#Region "Para remover do VB"
    ''' <summary>
    ''' This read-only shadow hides the base property from the property grid, and a reference typed
    ''' as FolderAdapter can neither set it nor use it without an obsolete warning. The same pattern
    ''' covers the properties that follow.
    ''' </summary>
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property AccessibleDescription As String
        Get
            Return MyBase.AccessibleDescription
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property AccessibleName As String
        Get
            Return MyBase.AccessibleName
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property AccessibleRole As String
        Get
            Return CStr(MyBase.AccessibleRole)
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property CausesValidation As Boolean
        Get
            Return MyBase.CausesValidation
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Tag As Object
        Get
            Return MyBase.Tag
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property DataBindings As ControlBindingsCollection
        Get
            Return MyBase.DataBindings
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property AutoSize As Boolean
        Get
            Return MyBase.AutoSize
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Margin As Padding
        Get
            Return MyBase.Margin
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property MaximumSize As Size
        Get
            Return MyBase.MaximumSize
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property MinimumSize As Size
        Get
            Return MyBase.MinimumSize
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property AllowDrop As Boolean
        Get
            Return MyBase.AllowDrop
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property ContextMenuStrip As ContextMenuStrip
        Get
            Return MyBase.ContextMenuStrip
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property DoubleBuffered As Boolean
        Get
            Return MyBase.DoubleBuffered
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property ImeMode As ImeMode
        Get
            Return MyBase.ImeMode
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property BackgroundImage As Image
        Get
            Return MyBase.BackgroundImage
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property BackgroundImageLayout As ImageLayout
        Get
            Return MyBase.BackgroundImageLayout
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Cursor As Cursor
        Get
            Return MyBase.Cursor
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Font As Font
        Get
            Return MyBase.Font
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property RightToLeft As RightToLeft
        Get
            Return MyBase.RightToLeft
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property UseWaitCursor As Boolean
        Get
            Return MyBase.UseWaitCursor
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Anchor As AnchorStyles
        Get
            Return MyBase.Anchor
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Multiline As Boolean
        Get
            Return MyBase.Multiline
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows Property TabIndex As Integer
        Get
            Return MyBase.TabIndex
        End Get
        Set(value As Integer)
            MyBase.TabIndex = value
        End Set
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property TabStop As Boolean
        Get
            Return MyBase.TabStop
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property ImageList As ImageList
        Get
            Return MyBase.ImageList
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property RightToLeftLayout As Boolean
        Get
            Return MyBase.RightToLeftLayout
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Alignment As TabAlignment
        Get
            Return MyBase.Alignment
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Appearance As TabAppearance
        Get
            Return MyBase.Appearance
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property DrawMode As TabDrawMode
        Get
            Return MyBase.DrawMode
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property HotTrack As Boolean
        Get
            Return MyBase.HotTrack
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows Property ItemSize As Size
        Get
            Return MyBase.ItemSize
        End Get
        Set(value As Size)
            MyBase.ItemSize = value
        End Set
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property Padding As Point
        Get
            Return MyBase.Padding
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property ShowToolTips As Boolean
        Get
            Return MyBase.ShowToolTips
        End Get
    End Property
    <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")>
    Public Shadows ReadOnly Property SizeMode As TabSizeMode
        Get
            Return MyBase.SizeMode
        End Get
    End Property
#End Region

#Region "IDisposable"
    Private _Disposed As Boolean = False

    ''' <summary>
    ''' Clears the references to SBO objects only once; later calls return immediately, and the base
    ''' control is always disposed with the same flag.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If _Disposed Then
            Return
        End If

        If disposing Then
            Me._SBOApplication = Nothing
            Me._SBOItems = Nothing
            Me._SBOFolders = Nothing
            Me._Border = Nothing
            Me._Form = Nothing
            Me._FromToPane = Nothing
        End If

        _Disposed = True

        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Shadows the base parameterless Dispose by disposing managed state and suppressing
    ''' finalization.
    ''' </summary>
    Public Overloads Sub Dispose()
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
End Namespace
