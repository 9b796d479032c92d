' Mirrors a Windows Forms check box, edited at design time, into a SAPbouiCOM check box item on a
' form at run time. Until LoadControlSBO or LoadControlSBOByPanel runs, the designer-facing
' properties are stored on placeholder item and check box objects. Those load methods either
' create the real form item and copy the stored values onto it, or adopt an item of the same name
' that is already on the form. After loading, the designer fields point at the live objects, so
' the same properties then read and write the form item directly. When WithEvents is true before
' loading, the adapter listens to application item events and re-raises presses of its own item;
' Dispose drops every reference, which also stops that listening.
Namespace Adapters
    ''' <summary>
    ''' DefaultEvent makes et_ITEM_PRESSED the event the Windows Forms designer wires up when the
    ''' control is double-clicked, so pressing the SBO item is treated as the main event.
    ''' </summary>
    <System.ComponentModel.DefaultEvent("et_ITEM_PRESSED")> _
        Public Class CheckBoxAdapter
        Inherits System.Windows.Forms.CheckBox

        ''' <summary>
        ''' Starts the design-surface control at 14 pixels high. Size keeps the WinForms size and
        ''' the designer item's Height in step.
        ''' </summary>
        Public Sub New()
            MyBase.Height = 14
        End Sub

        ''' <summary>
        ''' _Item and _CheckBox start as placeholder objects so that read-only properties such as
        ''' UniqueID and Height have something to read before loading. The load methods replace them
        ''' with the live form item and its Specific check box.
        ''' </summary>
        Private _Item As SAPbouiCOM.IItem = New Interfaces.SBOItem()
        Private _CheckBox As SAPbouiCOM.ICheckBox = New Interfaces.SBOCheckBox()

        ''' <summary>
        ''' Staging objects that hold designer-set values until loading copies them onto the new
        ''' item. Both load paths then replace them with the live objects, so later property writes
        ''' go straight to the form.
        ''' </summary>
        Private _DesignerItem As SAPbouiCOM.IItem = New Interfaces.SBOItem()
        Private _DesignerCheckBox As SAPbouiCOM.ICheckBox = New Interfaces.SBOCheckBox()

        ''' <summary>
        ''' _Form is set by either load method. SBOForm, LoadCheckbox and the event filter all
        ''' depend on it, so none of them can be used before loading.
        ''' </summary>
        Private _Form As SAPbouiCOM.IForm
        Private _SBOApplication As SAPbouiCOM.Application

        ''' <summary>
        ''' Declared WithEvents so that assigning an Application here attaches
        ''' _SBOApplicationWithEvents_ItemEvent, and setting it to Nothing detaches it.
        ''' SetWithEvents only assigns it when the WithEvents property is true.
        ''' </summary>
        Private WithEvents _SBOApplicationWithEvents As SAPbouiCOM.Application


        ''' <summary>
        ''' Read only by SetWithEvents during loading. Changing it after a load has no effect until
        ''' the next load call.
        ''' </summary>
        Private _WithEvents As Boolean = False


        ''' <summary>
        ''' When this stays Nothing or empty, LoadCheckbox creates a user data source with a
        ''' generated UID instead of using this one.
        ''' </summary>
        Private _DataSourceUID As String
        ''' <summary>
        ''' Data type of the generated user data source. It is ignored when DataSourceUID is
        ''' supplied.
        ''' </summary>
        Private _TypeDataSource As SAPbouiCOM.BoDataType = SAPbouiCOM.BoDataType.dt_SHORT_TEXT

        ''' <summary>
        ''' Passed as the table-name argument to DataBind.SetBound. It defaults to empty.
        ''' </summary>
        Private _DataSourceTableName As String = String.Empty

        ''' <summary>
        ''' Binds this adapter to a SAPbouiCOM form. Call it after all designer properties,
        ''' including WithEvents, have been set. Those values are applied only when the item does
        ''' not exist yet.
        ''' </summary>
        Public Sub LoadControlSBO(ByVal SBOForm As SAPbouiCOM.IForm)
            _SBOApplication = ApplicationAdapter.GetApplication
            _Form = SBOForm

            ' This must run before any item work so the event subscription exists as soon as the
            ' item is created.
            SetWithEvents()

            ' Looks the item up by Me.Name, which serves as the SBO item UID. A Nothing result
            ' selects the create path; anything else is adopted as it is.
            Dim existingItem = ApplicationAdapter.GetItem(SBOForm, Me.Name)
            If existingItem Is Nothing Then
                ' Creates the check box item with Me.Name as its UID. Specific returns the
                ' type-specific check box interface for that item.
                _Item = _Form.Items.Add(Me.Name, SAPbouiCOM.BoFormItemTypes.it_CHECK_BOX)
                _CheckBox = _Item.Specific

                ' Item-level values are copied first and check box values second. LoadCheckbox
                ' also creates and binds the data source.
                LoadProperties(_DesignerItem, _Item)
                LoadCheckbox(_DesignerCheckBox, _CheckBox)

                ' From here on the designer fields point at the live objects. Setters such as
                ' Enabled or Caption therefore change the form item directly, and the event
                ' handler's Enabled check reads live state.
                _DesignerItem = _Item
                _DesignerCheckBox = _CheckBox
            Else
                ' Adopt path: the staged designer values are not applied and no data source is
                ' created or bound. The existing item keeps its current properties.
                _Item = existingItem
                _CheckBox = _Item.Specific

                _DesignerItem = _Item
                _DesignerCheckBox = _CheckBox
            End If

            ' Registration runs on both paths, keyed by the form's UniqueID.
            ApplicationAdapter.RegisterToRecycle(Me, _Form.UniqueID)
        End Sub

        ''' <summary>
        ''' Same flow as LoadControlSBO, but it shifts the staged position by an initial offset and
        ''' confines the new item to one pane.
        ''' </summary>
        Public Sub LoadControlSBOByPanel(ByVal SBOForm As SAPbouiCOM.IForm, ByVal CurrentPane As Integer, ByVal InitLeft As Integer, ByVal InitTop As Integer)
            _SBOApplication = ApplicationAdapter.GetApplication
            _Form = SBOForm

            SetWithEvents()

            Dim existingItem = ApplicationAdapter.GetItem(SBOForm, Me.Name)
            If existingItem Is Nothing Then
                ' The offset is added to the staged values before LoadProperties copies them. For
                ' example, a staged Top of 15 and Left of 10 with InitTop 120 and InitLeft 5
                ' produce an item at Top 135, Left 15. Because the staging fields are then
                ' replaced by the live item, only the load that creates the item applies the
                ' shift.
                _DesignerItem.Top += InitTop
                _DesignerItem.Left += InitLeft

                _Item = _Form.Items.Add(Me.Name, SAPbouiCOM.BoFormItemTypes.it_CHECK_BOX)
                _CheckBox = _Item.Specific

                ' LoadProperties copies ToPane from the staged item. FromPane and ToPane must
                ' therefore be assigned after this call so CurrentPane wins.
                LoadProperties(_DesignerItem, _Item)
                ' Setting FromPane and ToPane to the same value shows the item only on
                ' CurrentPane.
                _Item.FromPane = CurrentPane
                _Item.ToPane = CurrentPane
                LoadCheckbox(_DesignerCheckBox, _CheckBox)

                ' The live objects replace the staging objects here, just as in LoadControlSBO.
                _DesignerItem = _Item
                _DesignerCheckBox = _CheckBox
            Else
                _Item = existingItem
                _CheckBox = _Item.Specific

                _DesignerItem = _Item
                _DesignerCheckBox = _CheckBox
            End If

            ApplicationAdapter.RegisterToRecycle(Me, _Form.UniqueID)
        End Sub

        ''' <summary>
        ''' Both parameters are typed Object, so every member access is late bound. The method works
        ''' for the placeholder SBOItem as well as a live IItem, but a missing member only fails at
        ''' run time. FromPane is not copied here.
        ''' </summary>
        Public Sub LoadProperties(ByVal DesignerObj As Object, ByVal ConcreteObj As Object)
            ConcreteObj.AffectsFormMode = DesignerObj.AffectsFormMode
            ConcreteObj.BackColor = DesignerObj.BackColor
            ConcreteObj.Description = DesignerObj.Description
            ConcreteObj.DisplayDesc = DesignerObj.DisplayDesc
            ConcreteObj.Enabled = DesignerObj.Enabled
            ConcreteObj.FontSize = DesignerObj.FontSize
            ConcreteObj.ForeColor = DesignerObj.ForeColor
            ConcreteObj.Height = DesignerObj.Height
            ConcreteObj.Left = DesignerObj.Left
            ConcreteObj.RightJustified = DesignerObj.RightJustified
            ConcreteObj.TextStyle = DesignerObj.TextStyle
            ConcreteObj.Top = DesignerObj.Top
            ConcreteObj.ToPane = DesignerObj.ToPane
            ConcreteObj.Visible = DesignerObj.Visible
            ConcreteObj.Width = DesignerObj.Width

            ' An empty LinkTo is skipped, so an unset link never overwrites the item's own value.
            If Not String.IsNullOrEmpty(DesignerObj.LinkTo) Then
                ConcreteObj.LinkTo = DesignerObj.LinkTo
            End If
        End Sub

        ''' <summary>
        ''' Binds the new check box to a data source and copies the caption, checked state and
        ''' on/off values from the staging check box. It reads SBOForm, so _Form must already be
        ''' set.
        ''' </summary>
        Public Sub LoadCheckbox(ByVal DesignerObj As SAPbouiCOM.ICheckBox, ByVal ConcreteObj As SAPbouiCOM.ICheckBox)
            Dim uid As String = DataSourceUID
            ' An explicit DataSourceUID is used as given; otherwise a user data source is
            ' generated on the form.
            If String.IsNullOrEmpty(uid) Then
                ' The UID is "DS" plus the control name, cut to its first 10 characters. A name of
                ' chk1 gives DSchk1, while chkActive gives DSchkActiv. Names that agree in their
                ' first eight characters therefore map to the same UID.
                uid = Mid(String.Format("DS{0}", Name), 1, 10)
                SBOForm.DataSources.UserDataSources.Add(uid, Me.TypeDataSource, 254)
            End If

            ' Binding happens on both branches, using DataSourceTableName (empty by default) as
            ' the table and uid as the alias.
            ConcreteObj.DataBind.SetBound(True, DataSourceTableName, uid)

            ConcreteObj.Caption = DesignerObj.Caption
            ConcreteObj.Checked = DesignerObj.Checked
            ' ValOn and ValOff are copied only when non-empty, so unset designer values leave the
            ' item's defaults in place.
            If Not String.IsNullOrEmpty(DesignerObj.ValOn) Then
                ConcreteObj.ValOn = DesignerObj.ValOn
            End If
            If Not String.IsNullOrEmpty(DesignerObj.ValOff) Then
                ConcreteObj.ValOff = DesignerObj.ValOff
            End If
        End Sub

        ''' <summary>
        ''' Assigning the WithEvents field hooks ItemEvent. When the property is false, the field is
        ''' left as it was.
        ''' </summary>
        Private Sub SetWithEvents()
            If [WithEvents] Then
                _SBOApplicationWithEvents = _SBOApplication
            End If
        End Sub


        ''' <summary>
        ''' Bracketed because WithEvents is a VB keyword. Set it before calling a load method, since
        ''' only the load methods read it.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property [WithEvents]() As Boolean
            Get
                Return _WithEvents
            End Get
            Set(ByVal value As Boolean)
                _WithEvents = value
            End Set
        End Property

        ''' <summary>
        ''' Set by the load methods from ApplicationAdapter.GetApplication. It is Nothing before
        ''' loading and after Dispose.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property SBOApplication() As SAPbouiCOM.Application
            Get
                Return _SBOApplication
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property SBOForm() As SAPbouiCOM.IForm
            Get
                Return _Form
            End Get
        End Property

        ''' <summary>
        ''' The placeholder item before loading, then the live form item.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property SBOItem() As SAPbouiCOM.IItem
            Get
                Return _Item
            End Get
        End Property

        ''' <summary>
        ''' Overloads re-exposes Control.Name in the SBO category. The value serves as the item UID
        ''' for Items.Add, GetItem and the event filter, and as the base of the generated
        ''' data-source UID, so renaming it after loading breaks the link to the form item.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Overloads Property Name() As String
            Get
                Return MyBase.Name
            End Get
            Set(ByVal value As String)
                MyBase.Name = value
            End Set
        End Property

        ''' <summary>
        ''' Reads _Item rather than the staging item, so before loading it returns whatever the
        ''' placeholder holds.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property UniqueID() As String
            Get
                Return _Item.UniqueID
            End Get
        End Property

        ''' <summary>
        ''' Like the other read-write item properties below, this goes through _DesignerItem. Before
        ''' loading it stores a value for LoadProperties to copy; after loading it writes straight
        ''' to the live item.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property AffectsFormMode() As Boolean
            Get
                Return _DesignerItem.AffectsFormMode
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.AffectsFormMode = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property BackColor() As Integer
            Get
                Return _DesignerItem.BackColor
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.BackColor = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property Description() As String
            Get
                Return _DesignerItem.Description
            End Get
            Set(ByVal value As String)
                _DesignerItem.Description = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property DisplayDesc() As Boolean
            Get
                Return _DesignerItem.DisplayDesc
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.DisplayDesc = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property Enabled() As Boolean
            Get
                Return _DesignerItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.Enabled = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property FontSize() As Integer
            Get
                Return _DesignerItem.FontSize
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.FontSize = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property ForeColor() As Integer
            Get
                Return _DesignerItem.ForeColor
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.ForeColor = value
            End Set
        End Property

        ''' <summary>
        ''' LoadProperties does not copy FromPane, so a staged value only matters through the live
        ''' item after loading. The panel load sets it explicitly.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property FromPane() As Integer
            Get
                Return _DesignerItem.FromPane
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.FromPane = value
            End Set
        End Property

        ''' <summary>
        ''' Height, Left, Top and Width are read-only and read _Item. Their staged values are
        ''' written through Size and Location instead.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Height() As Integer
            Get
                Return _Item.Height
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Left() As Integer
            Get
                Return _Item.Left
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property LinkTo() As String
            Get
                Return _DesignerItem.LinkTo
            End Get
            Set(ByVal value As String)
                _DesignerItem.LinkTo = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property RightJustified() As Boolean
            Get
                Return _DesignerItem.RightJustified
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.RightJustified = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Specific() As Object
            Get
                Return (_Item.Specific)
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
         Public Property TextStyle() As SAPbouiCOM.BoTextStyle
            Get
                Return _DesignerItem.TextStyle
            End Get
            Set(ByVal value As SAPbouiCOM.BoTextStyle)
                _DesignerItem.TextStyle = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
         <System.ComponentModel.Description("Propriedade do SBO Item")> _
         Public ReadOnly Property Top() As Integer
            Get
                Return _Item.Top
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item")> _
         <System.ComponentModel.Description("Propriedade do SBO Item")> _
         Public Property ToPane() As Integer
            Get
                Return _DesignerItem.ToPane
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.ToPane = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
         <System.ComponentModel.Description("Propriedade do SBO Item")> _
         Public ReadOnly Property Type() As SAPbouiCOM.BoFormItemTypes
            Get
                Return _Item.Type
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item")> _
         <System.ComponentModel.Description("Propriedade do SBO Item")> _
         Public Property Visible() As Boolean
            Get
                Return _DesignerItem.Visible
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.Visible = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item")> _
        <System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Width() As Integer
            Get
                Return _Item.Width
            End Get
        End Property


        ''' <summary>
        ''' Shadows the WinForms Size so that resizing on the design surface also records Height and
        ''' Width for LoadProperties. For example, a Size of 80 by 14 stages Width 80 and Height 14.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
       <System.ComponentModel.Description("Propriedade do SBO Item")> _
           Public Shadows Property Size() As System.Drawing.Size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal value As System.Drawing.Size)
                MyBase.Size = value
                _DesignerItem.Height = value.Height
                _DesignerItem.Width = value.Width
            End Set
        End Property

        ''' <summary>
        ''' Moving the control on the design surface stages X as Left and Y as Top, which the panel
        ''' load later offsets.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item")> _
       <System.ComponentModel.Description("Propriedade do SBO Item")> _
           Public Shadows Property Location() As System.Drawing.Point
            Get
                Return MyBase.Location
            End Get
            Set(ByVal value As System.Drawing.Point)
                MyBase.Location = value
                _DesignerItem.Left = value.X
                _DesignerItem.Top = value.Y
            End Set
        End Property


        ''' <summary>
        ''' Optional UID of an existing data source. Leave it empty to have LoadCheckbox create one.
        ''' </summary>
        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public Property DataSourceUID() As String
            Get
                Return _DataSourceUID
            End Get
            Set(ByVal value As String)
                _DataSourceUID = value
            End Set
        End Property

        ''' <summary>
        ''' Only consulted when LoadCheckbox generates a user data source. The field defaults to
        ''' short text.
        ''' </summary>
        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public Property TypeDataSource() As SAPbouiCOM.BoDataType
            Get
                Return _TypeDataSource
            End Get
            Set(ByVal value As SAPbouiCOM.BoDataType)
                _TypeDataSource = value
            End Set
        End Property

        ''' <summary>
        ''' Sent unchanged as the first binding argument of SetBound, alongside the resolved UID.
        ''' </summary>
        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public Property DataSourceTableName() As String
            Get
                Return _DataSourceTableName
            End Get
            Set(ByVal value As String)
                _DataSourceTableName = value
            End Set
        End Property

        ''' <summary>
        ''' The placeholder check box before loading, then the live Specific check box.
        ''' </summary>
        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public ReadOnly Property SBOCheckBox() As SAPbouiCOM.ICheckBox
            Get
                Return _CheckBox
            End Get
        End Property

        ''' <summary>
        ''' Writes the SBO caption and the base Text together, so the design surface shows the same
        ''' caption the form item will get.
        ''' </summary>
        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public Property Caption() As String
            Get
                Return _DesignerCheckBox.Caption
            End Get
            Set(ByVal value As String)
                _DesignerCheckBox.Caption = value
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Overloads Text to behave like Caption. Reading it returns the staging or live caption,
        ''' not the base control's text.
        ''' </summary>
        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public Overloads Property Text() As String
            Get
                Return _DesignerCheckBox.Caption
            End Get
            Set(ByVal value As String)
                _DesignerCheckBox.Caption = value
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Bracketed because it shadows the base Checked. It keeps the designer check mark and the
        ''' SBO checked state in step.
        ''' </summary>
        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public Overloads Property [Checked]() As Boolean
            Get
                Return _DesignerCheckBox.Checked
            End Get
            Set(ByVal value As Boolean)
                _DesignerCheckBox.Checked = value
                MyBase.Checked = value
            End Set
        End Property

        ''' <summary>
        ''' An empty ValOff or ValOn set here is not copied by LoadCheckbox.
        ''' </summary>
        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public Property ValOff() As String
            Get
                Return _DesignerCheckBox.ValOff
            End Get
            Set(ByVal value As String)
                _DesignerCheckBox.ValOff = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO CheckBox")> _
        <System.ComponentModel.Description("Propriedade do SBO CheckBox")> _
        Public Property ValOn() As String
            Get
                Return _DesignerCheckBox.ValOn
            End Get
            Set(ByVal value As String)
                _DesignerCheckBox.ValOn = value
            End Set
        End Property

        ''' <summary>
        ''' Raised only by _SBOApplicationWithEvents_ItemEvent, so it never fires unless WithEvents
        ''' was true at load time.
        ''' </summary>
        <System.ComponentModel.Category("SAPbo_Event")> _
         <System.ComponentModel.Description("SAPbo_Event")> _
        Public Event et_ITEM_PRESSED As ApplicationAdapter.SBOItemEvent

        ''' <summary>
        ''' This runs for every item event the application raises on any form, which is why it
        ''' filters before raising anything.
        ''' </summary>
        Private Sub _SBOApplicationWithEvents_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplicationWithEvents.ItemEvent
            ' A disposed adapter ignores events that may still arrive.
            If _Disposed Then
                Exit Sub
            End If

            ' Matches on form UID, item UID (Me.Name) and press events only. AndAlso stops at the
            ' first failed test, so SBOForm is read only while the handler is attached.
            If FormUID = SBOForm.UniqueID AndAlso pVal.ItemUID = Me.Name AndAlso pVal.EventType = SAPbouiCOM.BoEventTypes.et_ITEM_PRESSED Then
                ' _DesignerItem is set to Nothing by Dispose, so this returns instead of
                ' dereferencing it.
                If _DesignerItem Is Nothing Then
                    Exit Sub
                End If

                ' After loading, _DesignerItem is the live item, so presses on a disabled item are
                ' not re-raised.
                If Not _DesignerItem.Enabled Then
                    Exit Sub
                End If

                ' Forwards the original FormUID, pVal and BubbleEvent to subscribers.
                RaiseEvent et_ITEM_PRESSED(FormUID, pVal, BubbleEvent)
            End If
        End Sub

#Region "Propriedades não compatíveis"
        ''' <summary>
        ''' Members in this region hide WinForms properties from the property grid. Most of them
        ''' become read-only so designer code cannot set them on this control.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AccessibleDescription As String
            Get
                Return MyBase.AccessibleDescription
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AccessibleName As String
            Get
                Return MyBase.AccessibleName
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AccessibleRole As String
            Get
                Return MyBase.AccessibleRole
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property CausesValidation As Boolean
            Get
                Return MyBase.CausesValidation
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Tag As Object
            Get
                Return MyBase.Tag
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property DataBindings As System.Windows.Forms.ControlBindingsCollection
            Get
                Return MyBase.DataBindings
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Margin As System.Windows.Forms.Padding
            Get
                Return MyBase.Margin
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property MaximumSize As System.Drawing.Size
            Get
                Return MyBase.MaximumSize
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.Localizable(False)> _
       <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property MinimumSize As System.Drawing.Size
            Get
                Return MyBase.MinimumSize
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
      <System.ComponentModel.Localizable(False)> _
      <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Padding As System.Windows.Forms.Padding
            Get
                Return MyBase.Padding
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
     <System.ComponentModel.Localizable(False)> _
     <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
     <System.ComponentModel.Localizable(False)> _
     <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
     <System.ComponentModel.Localizable(False)> _
     <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property DoubleBuffered As Boolean
            Get
                Return MyBase.DoubleBuffered
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImeMode As System.Windows.Forms.ImeMode
            Get
                Return MyBase.ImeMode
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property BackgroundImage As System.Drawing.Image
            Get
                Return MyBase.BackgroundImage
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property BackgroundImageLayout As System.Windows.Forms.ImageLayout
            Get
                Return MyBase.BackgroundImageLayout
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Cursor As System.Windows.Forms.Cursor
            Get
                Return MyBase.Cursor
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Font As System.Drawing.Font
            Get
                Return MyBase.Font
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property RightToLeft As System.Windows.Forms.RightToLeft
            Get
                Return MyBase.RightToLeft
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property UseWaitCursor As Boolean
            Get
                Return MyBase.UseWaitCursor
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property TextAlign As System.Windows.Forms.HorizontalAlignment
            Get
                Return MyBase.TextAlign
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
      <System.ComponentModel.Localizable(False)> _
      <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Anchor As System.Windows.Forms.AnchorStyles
            Get
                Return MyBase.Anchor
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Dock As System.Windows.Forms.DockStyle
            Get
                Return MyBase.Dock
            End Get
        End Property
        ''' <summary>
        ''' Unlike most members in this region, TabIndex and Image keep a setter, which forwards to
        ''' the base control.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads Property TabIndex As Integer
            Get
                Return MyBase.TabIndex
            End Get
            Set(ByVal value As Integer)
                MyBase.TabIndex = value
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property TabStop As Boolean
            Get
                Return MyBase.TabStop
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Localizable(False)> _
    <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property FlatStyle As System.Windows.Forms.FlatStyle
            Get
                Return MyBase.FlatStyle
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.Localizable(False)> _
  <Obsolete("Não compatível com SAPbo")> _
        Public Overloads Property Image As System.Drawing.Image
            Get
                Return MyBase.Image
            End Get
            Set(ByVal value As System.Drawing.Image)
                MyBase.Image = value
            End Set
        End Property
        <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.Localizable(False)> _
  <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImageIndex As Integer
            Get
                Return MyBase.ImageIndex
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.Localizable(False)> _
  <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImageAlign As System.Drawing.ContentAlignment
            Get
                Return MyBase.ImageAlign
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.Localizable(False)> _
  <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImageKey As String
            Get
                Return MyBase.ImageKey
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.Localizable(False)> _
  <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImageList As System.Windows.Forms.ImageList
            Get
                Return MyBase.ImageList
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.Localizable(False)> _
  <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property UseMnemonic As Boolean
            Get
                Return MyBase.UseMnemonic
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.Localizable(False)> _
  <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AutoEllipsis As Boolean
            Get
                Return MyBase.AutoEllipsis
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.Localizable(False)> _
  <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property UseCompatibleTextRendering As Boolean
            Get
                Return MyBase.UseCompatibleTextRendering
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AutoCheck As Boolean
            Get
                Return MyBase.AutoCheck
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property CheckAlign As System.Drawing.ContentAlignment
            Get
                Return MyBase.CheckAlign
            End Get
        End Property
        <System.ComponentModel.Browsable(False)> _
   <System.ComponentModel.Localizable(False)> _
   <Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property CheckState As System.Windows.Forms.CheckState
            Get
                Return MyBase.CheckState
            End Get
        End Property

#End Region


#Region " IDisposable Support "

        ''' <summary>
        ''' Checked by Dispose to make repeated calls harmless, and by the event handler to ignore
        ''' late events.
        ''' </summary>
        Private _Disposed As Boolean = False

        ''' <summary>
        ''' Releases SBO references only when disposing is true, but marks the adapter disposed and
        ''' calls the base Dispose on both paths.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If _Disposed Then
                Exit Sub
            End If

            If disposing Then
                ' Clearing the WithEvents field detaches the ItemEvent handler before the other
                ' references are dropped.
                _SBOApplicationWithEvents = Nothing
                _Item = Nothing
                _CheckBox = Nothing
                _DesignerItem = Nothing
                _DesignerCheckBox = Nothing
                _Form = Nothing
                _SBOApplication = Nothing
            End If

            ' Set before the base call, so a re-entrant Dispose exits at the guard above.
            _Disposed = True

            ' Lets the base check box release its own window resources.
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Overloads the public Dispose to run the disposing path and skip finalization, since all
        ''' cleanup has already been done.
        ''' </summary>
        Public Overloads Sub Dispose()
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class
End Namespace
