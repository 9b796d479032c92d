' Wraps a SAP Business One UI edit item in a Windows Forms TextBox so it can be laid out in the
' designer and then built on a live SBO form. Before loading, designer-time property setters write
' into the initial item and edit-text objects. LoadControlSBO or LoadControlSBOByPanel then either
' adopts an existing item with the same name or creates one. When creating, they copy those values
' onto it through LoadProperties and LoadEditText. Either way, the designer fields are then
' pointed at the live objects, so later property writes reach the form directly. When events are
' enabled or the control is docked, the application's ItemEvent is handled to re-raise per-type
' events for this item, toggle an optional search icon and recompute docked geometry on form
' resize.
Imports System.ComponentModel

Namespace Adapters

''' <summary>
''' Double-clicking the control in the designer wires et_ALL_EVENTS by default. The TextBox base
''' only supplies the design-surface preview, while the SBO state lives in the private item and
''' edit-text fields below.
''' </summary>
<DefaultEvent("et_ALL_EVENTS")> _
Public Class EditTextAdapter
    Inherits TextBox

#Region "Variables"

#Region "SBO Objects"
    ''' <summary>
    ''' Live item on the SBO form once loaded. Before loading it holds the object created in the
    ''' constructor, so UniqueID, Top, Left, Width, Height, Type and Specific read that object until
    ''' then.
    ''' </summary>
    Private _Item As SAPbouiCOM.IItem
    ''' <summary>
    ''' Edit-text view of _Item, obtained by casting _Item.Specific after loading.
    ''' ChooseFromListAlias, ChooseFromListUID and DataBind read from here.
    ''' </summary>
    Private _EditText As SAPbouiCOM.IEditText
    ''' <summary>
    ''' Collects item properties set at design time. After loading it refers to the same object as
    ''' _Item, so the designer-backed properties then read and write the live item.
    ''' </summary>
    Private _DesignerItem As SAPbouiCOM.IItem
    ''' <summary>
    ''' Counterpart of _DesignerItem for edit-text settings such as Value, String, TabOrder and
    ''' ScrollBars. It is aliased to _EditText after loading.
    ''' </summary>
    Private _DesignerEditText As SAPbouiCOM.IEditText
    ''' <summary>
    ''' Form passed to the load methods. Its UniqueID filters incoming events and is handed to the
    ''' recycle registration.
    ''' </summary>
    Private _Form As SAPbouiCOM.IForm
    Private _SBOApplication As SAPbouiCOM.Application
    ''' <summary>
    ''' Declared WithEvents, so assigning it hooks the ItemEvent handler below and setting it to
    ''' Nothing unhooks it. SetWithEvents is the only place that assigns a live application to it.
    ''' </summary>
    Private WithEvents _SBOApplicationWithEvents As SAPbouiCOM.Application
#End Region

#Region "SBO Item"
    ''' <summary>
    ''' When False and the control is not docked, SetWithEvents leaves the event field empty, so
    ''' none of this control's events are ever raised.
    ''' </summary>
    Private _WithEvents As Boolean = False
#End Region

#Region "SBO EditText"
    Private _ShowSearchIconOnGotFocus As Boolean
    Private _DataSourceUID As String
    ''' <summary>
    ''' Empty by default. It is passed as the table name to SetBound in LoadEditText.
    ''' </summary>
    Private _DataSourceTableName As String = String.Empty
    Private _TypeDataSource As SAPbouiCOM.BoDataType
    ''' <summary>
    ''' Length for an auto-created user data source. Zero, the default, or any negative value falls
    ''' back to 254.
    ''' </summary>
    Private _LenDataSource As Integer
    ''' <summary>
    ''' Selects it_EXTEDIT instead of it_EDIT at creation, enables copying ScrollBars, and trims the
    ''' size of a Bottom-docked item.
    ''' </summary>
    Private _QuebraAutomaticaLinha As Boolean = False
#End Region
#End Region

    ''' <summary>
    ''' Fills the four SBO fields with fresh objects, so designer property setters have somewhere to
    ''' write before any form exists. The base TextBox settings only shape the design-surface
    ''' preview.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me._Item = New Interfaces.SBOItem()
        Me._EditText = New Interfaces.SBOEditText()
        Me._DesignerItem = New Interfaces.SBOItem()
        Me._DesignerEditText = New Interfaces.SBOEditText()
        MyBase.Multiline = True
        MyBase.Height = 14
        MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        MyBase.BackColor = Color.FromArgb(255, 255, 128)
    End Sub

    ''' <summary>
    ''' Must run after the control's Name is final, because Name is the SBO item UID used for
    ''' lookup, creation, data-source naming and event matching.
    ''' </summary>
    Public Sub LoadControlSBO(ByVal SBOForm As SAPbouiCOM.IForm)
        Me._SBOApplication = ApplicationAdapter.GetApplication
        Me._Form = SBOForm
        ' Has to follow the assignment of _SBOApplication, since SetWithEvents copies that field
        ' into the event-bearing one.
        Me.SetWithEvents()
        Dim existingItem As Object = ApplicationAdapter.GetItem(SBOForm, Me.Name)

        ' An item already on the form is adopted as it is: no designer values are copied and no
        ' resize is done. The designer fields are pointed at it so that later property writes go
        ' straight to the form.
        If Not existingItem Is Nothing Then
            Me._Item = DirectCast(existingItem, SAPbouiCOM.IItem)
            Me._EditText = DirectCast(Me._Item.Specific, SAPbouiCOM.IEditText)
            Me._DesignerItem = Me._Item
            Me._DesignerEditText = Me._EditText
        Else
            ' The item type is fixed at creation, so QuebraAutomaticaLinha has to be set before
            ' loading to have any effect.
            If Me.QuebraAutomaticaLinha Then
                Me._Item = Me._Form.Items.Add(Me.Name, SAPbouiCOM.BoFormItemTypes.it_EXTEDIT)
            Else
                Me._Item = Me._Form.Items.Add(Me.Name, SAPbouiCOM.BoFormItemTypes.it_EDIT)
            End If
            Me._EditText = DirectCast(Me._Item.Specific, SAPbouiCOM.IEditText)

            ' Copies the design-time values onto the new item. This must happen while the designer
            ' fields still hold the design-time objects, that is, before the aliasing below.
            Me.LoadProperties(Me._DesignerItem, Me._Item)
            Me.LoadEditText(Me._DesignerEditText, Me._EditText)

            ' From here on, every property that reads or writes _DesignerItem or _DesignerEditText
            ' acts on the live item.
            Me._DesignerItem = Me._Item
            Me._DesignerEditText = Me._EditText
            ' Acts only when Dock is set; it positions the new item relative to its container or
            ' the form.
            Me.ResizeEditTextControl()
        End If

        ' Runs for both adopted and newly created items.
        ApplicationAdapter.RegisterToRecycle(Me, Me._Form.UniqueID)
    End Sub

    ''' <summary>
    ''' Same flow as LoadControlSBO, for an item placed inside a pane-based container: the
    ''' container's origin is added to the designer position and the item is limited to CurrentPane.
    ''' </summary>
    Public Sub LoadControlSBOByPanel(ByVal SBOForm As SAPbouiCOM.IForm, _
                                     ByVal CurrentPane As Integer, _
                                     ByVal InitLeft As Integer, _
                                     ByVal InitTop As Integer)

        Me._SBOApplication = ApplicationAdapter.GetApplication
        Me._Form = SBOForm
        Me.SetWithEvents()
        Dim existingItem As Object = ApplicationAdapter.GetItem(SBOForm, Me.Name)


        If Not existingItem Is Nothing Then
            Me._Item = DirectCast(existingItem, SAPbouiCOM.IItem)
            Me._EditText = DirectCast(Me._Item.Specific, SAPbouiCOM.IEditText)
            Me._DesignerItem = Me._Item
            Me._DesignerEditText = Me._EditText
        Else
            ' The offset is applied to the design-time object before it is copied, so designer
            ' coordinates are treated as relative to the container. With designer Top 10 and
            ' InitTop 50, the item is created at Top 60. Adopted items in the branch above keep
            ' their existing position.
            Me._DesignerItem.Top = Me._DesignerItem.Top + InitTop
            Me._DesignerItem.Left = Me._DesignerItem.Left + InitLeft

            If Me.QuebraAutomaticaLinha Then
                Me._Item = Me._Form.Items.Add(Me.Name, SAPbouiCOM.BoFormItemTypes.it_EXTEDIT)
            Else
                Me._Item = Me._Form.Items.Add(Me.Name, SAPbouiCOM.BoFormItemTypes.it_EDIT)
            End If
            Me._EditText = DirectCast(Me._Item.Specific, SAPbouiCOM.IEditText)

            Me.LoadProperties(Me._DesignerItem, Me._Item)

            ' Set after LoadProperties so that CurrentPane overrides the FromPane and ToPane
            ' values copied from the designer.
            Me._Item.FromPane = CurrentPane
            Me._Item.ToPane = CurrentPane

            Me.LoadEditText(Me._DesignerEditText, Me._EditText)

            Me._DesignerItem = Me._Item
            Me._DesignerEditText = Me._EditText
            Me.ResizeEditTextControl()
        End If

        ApplicationAdapter.RegisterToRecycle(Me, Me._Form.UniqueID)
    End Sub

    ''' <summary>
    ''' Copies layout and appearance from one item to another, property by property. It creates
    ''' nothing and is called with the design-time object as source and the new item as target.
    ''' </summary>
    Public Sub LoadProperties(ByVal DesignerObj As SAPbouiCOM.IItem, ByVal ConcreteObj As SAPbouiCOM.IItem)
        ConcreteObj.AffectsFormMode = DesignerObj.AffectsFormMode
        ConcreteObj.BackColor = DesignerObj.BackColor
        ConcreteObj.Description = DesignerObj.Description
        ConcreteObj.DisplayDesc = DesignerObj.DisplayDesc
        ConcreteObj.Enabled = DesignerObj.Enabled
        ConcreteObj.FontSize = DesignerObj.FontSize
        ConcreteObj.ForeColor = DesignerObj.ForeColor
        ' Height and Width come from the designer size set through Size; a docked item is resized
        ' again afterwards by ResizeEditTextControl.
        ConcreteObj.Height = DesignerObj.Height
        ConcreteObj.Left = DesignerObj.Left

        ConcreteObj.RightJustified = DesignerObj.RightJustified
        ConcreteObj.TextStyle = DesignerObj.TextStyle
        ConcreteObj.Top = DesignerObj.Top
        ConcreteObj.FromPane = DesignerObj.FromPane
        ConcreteObj.ToPane = DesignerObj.ToPane
        ConcreteObj.Visible = DesignerObj.Visible
        ConcreteObj.Width = DesignerObj.Width

        ' LinkTo is copied only when set, so an empty designer value leaves the new item's default
        ' untouched.
        If Not String.IsNullOrEmpty(DesignerObj.LinkTo) Then
            ConcreteObj.LinkTo = DesignerObj.LinkTo
        End If
    End Sub

    ''' <summary>
    ''' Ensures a data source exists and binds the edit text to it before copying the designer's
    ''' edit-text values, so String and Value are assigned only after binding.
    ''' </summary>
    Public Sub LoadEditText(ByVal DesignerObj As SAPbouiCOM.IEditText, ByVal ConcreteObj As SAPbouiCOM.IEditText)
        Dim TmpDataSourceUID As String = Me.DataSourceUID

        ' With no DataSourceUID set, a user data source is created with a UID derived from Name.
        ' With one set, nothing is created and the source with that UID is bound.
        If String.IsNullOrEmpty(TmpDataSourceUID) Then
            ' Mid is one-based and keeps at most ten characters. Name "txtCustomerCode" gives
            ' "DStxtCusto", so names sharing their first eight characters map to the same UID.
            TmpDataSourceUID = Mid(String.Format("DS{0}", Me.Name), 1, 10)

            ' TypeDataSource is used as it is. A LenDataSource of 0, the field's default, gives
            ' length 254.
            If Me.LenDataSource > 0 Then
                Me.SBOForm.DataSources.UserDataSources.Add(TmpDataSourceUID, Me.TypeDataSource, Me.LenDataSource)
            Else
                Me.SBOForm.DataSources.UserDataSources.Add(TmpDataSourceUID, Me.TypeDataSource, 254)
            End If
        End If

        ' Binding uses TmpDataSourceUID rather than DataSourceUID, so the generated name is used
        ' when none was given. DataSourceTableName is empty unless set.
        ConcreteObj.DataBind.SetBound(True, Me.DataSourceTableName, TmpDataSourceUID)
        ConcreteObj.BackColor = DesignerObj.BackColor
        ConcreteObj.FontSize = DesignerObj.FontSize
        ConcreteObj.ForeColor = DesignerObj.ForeColor
        ConcreteObj.String = DesignerObj.String
        ConcreteObj.SuppressZeros = DesignerObj.SuppressZeros
        ConcreteObj.TabOrder = DesignerObj.TabOrder
        ConcreteObj.TextStyle = DesignerObj.TextStyle
        ConcreteObj.Value = DesignerObj.Value
        ConcreteObj.IsPassword = DesignerObj.IsPassword

        ' ScrollBars is copied only for the QuebraAutomaticaLinha item type.
        If Me.QuebraAutomaticaLinha Then
            ConcreteObj.ScrollBars = DesignerObj.ScrollBars
        End If
        ' The alias is copied only together with a non-empty UID, so an alias set without a UID is
        ' dropped.
        If Not String.IsNullOrEmpty(DesignerObj.ChooseFromListUID) Then
            ConcreteObj.ChooseFromListUID = DesignerObj.ChooseFromListUID
            ConcreteObj.ChooseFromListAlias = DesignerObj.ChooseFromListAlias
        End If
    End Sub

    ''' <summary>
    ''' Hooks application item events when WithEvents is set or the control is docked; docking needs
    ''' them so that form resizes can re-run the layout. Once hooked, nothing here unhooks them
    ''' before Dispose.
    ''' </summary>
    Private Sub SetWithEvents()
        If Me.WithEvents = True Or Me.Dock <> DockStyle.None Then
            Me._SBOApplicationWithEvents = _SBOApplication
        End If
    End Sub

#Region "SBO Item"

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Property [WithEvents]() As Boolean
        Get
            Return Me._WithEvents
        End Get
        Set(ByVal value As Boolean)
            Me._WithEvents = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public ReadOnly Property SBOApplication() As SAPbouiCOM.Application
        Get
            Return Me._SBOApplication
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public ReadOnly Property SBOForm() As SAPbouiCOM.IForm
        Get
            Return Me._Form
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public ReadOnly Property SBOItem() As SAPbouiCOM.IItem
        Get
            Return Me._Item
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property Name() As String
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public ReadOnly Property UniqueID() As String
        Get
            Return Me._Item.UniqueID
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property AffectsFormMode() As Boolean
        Get
            Return Me._DesignerItem.AffectsFormMode
        End Get
        Set(ByVal value As Boolean)
            Me._DesignerItem.AffectsFormMode = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property BackColor() As Integer
        Get
            Return Me._DesignerItem.BackColor
        End Get
        Set(ByVal value As Integer)
            Me._DesignerItem.BackColor = value
            Me._DesignerEditText.BackColor = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property Description() As String
        Get
            Return Me._DesignerItem.Description
        End Get
        Set(ByVal value As String)
            Me._DesignerItem.Description = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property DisplayDesc() As Boolean
        Get
            Return Me._DesignerItem.DisplayDesc
        End Get
        Set(ByVal value As Boolean)
            Me._DesignerItem.DisplayDesc = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property Enabled() As Boolean
        Get
            Return Me._DesignerItem.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me._DesignerItem.Enabled = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property FontSize() As Integer
        Get
            Return Me._DesignerItem.FontSize
        End Get
        Set(ByVal value As Integer)
            Me._DesignerItem.FontSize = value
            Me._DesignerEditText.FontSize = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property ForeColor() As Integer
        Get
            Return Me._DesignerItem.ForeColor
        End Get
        Set(ByVal value As Integer)
            Me._DesignerItem.ForeColor = value
            Me._DesignerEditText.ForeColor = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property FromPane() As Integer
        Get
            Return Me._DesignerItem.FromPane
        End Get
        Set(ByVal value As Integer)
            Me._DesignerItem.FromPane = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads ReadOnly Property Height() As Integer
        Get
            Return Me._Item.Height
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads ReadOnly Property Left() As Integer
        Get
            Return Me._Item.Left
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property LinkTo() As String
        Get
            Return Me._DesignerItem.LinkTo
        End Get
        Set(ByVal value As String)
            Me._DesignerItem.LinkTo = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property RightJustified() As Boolean
        Get
            Return Me._DesignerItem.RightJustified
        End Get
        Set(ByVal value As Boolean)
            Me._DesignerItem.RightJustified = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public ReadOnly Property Specific() As Object
        Get
            Return Me._Item.Specific
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property TextStyle() As SAPbouiCOM.BoTextStyle
        Get
            Return Me._DesignerItem.TextStyle
        End Get
        Set(ByVal value As SAPbouiCOM.BoTextStyle)
            Me._DesignerItem.TextStyle = value
            Me._DesignerEditText.TextStyle = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads ReadOnly Property Top() As Integer
        Get
            Return Me._Item.Top
        End Get
    End Property


    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property ToPane() As Integer
        Get
            Return Me._DesignerItem.ToPane
        End Get
        Set(ByVal value As Integer)
            Me._DesignerItem.ToPane = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads ReadOnly Property Type() As SAPbouiCOM.BoFormItemTypes
        Get
            ' After creation this reports it_EXTEDIT or it_EDIT depending on
            ' QuebraAutomaticaLinha; for an adopted item it reports that item's own type.
            Return Me._Item.Type
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property Visible() As Boolean
        Get
            Return Me._DesignerItem.Visible
        End Get
        Set(ByVal value As Boolean)
            Me._DesignerItem.Visible = value
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads ReadOnly Property Width() As Integer
        Get
            Return Me._Item.Width
        End Get
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property Size() As Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As Size)
            MyBase.Size = value
            Me._DesignerItem.Height = value.Height
            Me._DesignerItem.Width = value.Width
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property Location() As Point
        Get
            Return MyBase.Location
        End Get
        Set(ByVal value As Point)
            MyBase.Location = value
            Me._DesignerItem.Left = value.X
            Me._DesignerItem.Top = value.Y
        End Set
    End Property

    <Category("SBO Item"), _
    Description("Propriedade do SBO Item")> _
    Public Overloads Property Dock() As DockStyle
        Get
            Return MyBase.Dock
        End Get
        Set(ByVal value As DockStyle)
            MyBase.Dock = value
        End Set
    End Property

#End Region

#Region "SBO EditText"

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property ShowSearchIconOnGotFocus() As Boolean
        Get
            Return Me._ShowSearchIconOnGotFocus
        End Get
        Set(ByVal value As Boolean)
            Me._ShowSearchIconOnGotFocus = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property DataSourceUID() As String
        Get
            Return Me._DataSourceUID
        End Get
        Set(ByVal value As String)
            Me._DataSourceUID = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property DataSourceTableName() As String
        Get
            Return Me._DataSourceTableName
        End Get
        Set(ByVal value As String)
            Me._DataSourceTableName = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property TypeDataSource() As SAPbouiCOM.BoDataType
        Get
            Return Me._TypeDataSource
        End Get
        Set(ByVal value As SAPbouiCOM.BoDataType)
            Me._TypeDataSource = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property LenDataSource() As Integer
        Get
            Return Me._LenDataSource
        End Get
        Set(ByVal value As Integer)
            Me._LenDataSource = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property QuebraAutomaticaLinha() As Boolean
        Get
            Return Me._QuebraAutomaticaLinha
        End Get
        Set(ByVal value As Boolean)
            Me._QuebraAutomaticaLinha = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public ReadOnly Property SBOEditText() As SAPbouiCOM.IEditText
        Get
            ' The live edit text after loading; before loading it is the object created in the
            ' constructor.
            Return Me._EditText
        End Get
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property Active() As Boolean
        Get
            Return Me._DesignerEditText.Active
        End Get
        Set(ByVal value As Boolean)
            Me._DesignerEditText.Active = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public ReadOnly Property ChooseFromListAlias() As String
        Get
            Return Me._EditText.ChooseFromListAlias
        End Get
    End Property


    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public ReadOnly Property ChooseFromListUID() As String
        Get
            Return Me._EditText.ChooseFromListUID
        End Get
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public ReadOnly Property DataBind() As SAPbouiCOM.DataBind
        Get
            ' Read from the live edit text, on which LoadEditText has already called SetBound.
            Return Me._EditText.DataBind
        End Get
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property ScrollBars() As SAPbouiCOM.BoScrollBars
        Get
            Return Me._DesignerEditText.ScrollBars
        End Get
        Set(ByVal value As SAPbouiCOM.BoScrollBars)
            Me._DesignerEditText.ScrollBars = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property [String]() As String
        Get
            Return Me._DesignerEditText.String
        End Get
        Set(ByVal value As String)
            Me._DesignerEditText.String = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property SuppressZeros() As Boolean
        Get
            Return Me._DesignerEditText.SuppressZeros
        End Get
        Set(ByVal value As Boolean)
            Me._DesignerEditText.SuppressZeros = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property TabOrder() As Integer
        Get
            Return Me._DesignerEditText.TabOrder
        End Get
        Set(ByVal value As Integer)
            Me._DesignerEditText.TabOrder = value
        End Set
    End Property

    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property Value() As String
        Get
            Return Me._DesignerEditText.Value
        End Get
        Set(ByVal value As String)
            Me._DesignerEditText.Value = value
            MyBase.Text = value
        End Set
    End Property


    <Category("SBO EditText"), _
    Description("Propriedade do SBO EditText")> _
    Public Overloads Property Text() As String
        Get
            Return Me._DesignerEditText.Value
        End Get
        Set(ByVal value As String)
            Me._DesignerEditText.Value = value
            MyBase.Text = value
        End Set
    End Property

#End Region

#Region "SBO Item Events"
    ''' <summary>
    ''' Each event below is raised only for events on the item whose UID equals Name, on this
    ''' control's form, while the item is enabled and the control is not disposed.
    ''' </summary>
    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_CLICK As ApplicationAdapter.SBOItemEvent

    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_COMBO_SELECT As ApplicationAdapter.SBOItemEvent

    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_DOUBLE_CLICK As ApplicationAdapter.SBOItemEvent

    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_GOT_FOCUS As ApplicationAdapter.SBOItemEvent

    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_ITEM_PRESSED As ApplicationAdapter.SBOItemEvent

    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_KEY_DOWN As ApplicationAdapter.SBOItemEvent

    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_LOST_FOCUS As ApplicationAdapter.SBOItemEvent

    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_RIGHT_CLICK As ApplicationAdapter.SBOItemEvent

    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_VALIDATE As ApplicationAdapter.SBOItemEvent

    ''' <summary>
    ''' Raised only when the incoming event type is itself et_ALL_EVENTS; it is not a catch-all for
    ''' the other types.
    ''' </summary>
    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_ALL_EVENTS As ApplicationAdapter.SBOItemEvent

#End Region

#Region "SBO Application Events"

    ''' <summary>
    ''' Runs for every item event in the application once hooked, so each check filters down to this
    ''' form and item. BubbleEvent is passed ByRef so that subscribers can change it for the SBO
    ''' action.
    ''' </summary>
    Private Sub _SBOApplicationWithEvents_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplicationWithEvents.ItemEvent

        ' Ignores events that arrive after Dispose, when the form and item references are already
        ' cleared.
        If _Disposed Then
            Return
        End If

        ' Both the item match and the resize handling below apply only to this control's form.
        If FormUID = Me.SBOForm.UniqueID Then
            If pVal.ItemUID = Me.Name Then

                ' A disabled item raises nothing. Returning here also skips the search-click and
                ' resize checks for that event.
                If (_DesignerItem Is Nothing) OrElse (Me._DesignerItem.Enabled = False) Then
                    Return
                End If

                Select Case pVal.EventType
                    Case SAPbouiCOM.BoEventTypes.et_CLICK
                        RaiseEvent et_CLICK(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_COMBO_SELECT
                        RaiseEvent et_COMBO_SELECT(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_DOUBLE_CLICK
                        RaiseEvent et_DOUBLE_CLICK(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_GOT_FOCUS
                        ' ActionSuccess gates the toggle, so a focus change that did not succeed
                        ' leaves the icon as it is. The event is raised either way.
                        If Me.ShowSearchIconOnGotFocus AndAlso _
                           pVal.ActionSuccess Then
                            Me.SetSearchIconVisible(True)
                        End If
                        RaiseEvent et_GOT_FOCUS(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_ITEM_PRESSED
                        RaiseEvent et_ITEM_PRESSED(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_KEY_DOWN
                        RaiseEvent et_KEY_DOWN(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_LOST_FOCUS
                        If Me.ShowSearchIconOnGotFocus AndAlso _
                           pVal.ActionSuccess Then
                            Me.SetSearchIconVisible(False)
                        End If
                        RaiseEvent et_LOST_FOCUS(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_RIGHT_CLICK
                        RaiseEvent et_RIGHT_CLICK(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_VALIDATE
                        RaiseEvent et_VALIDATE(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_ALL_EVENTS
                        RaiseEvent et_ALL_EVENTS(FormUID, pVal, BubbleEvent)

                    ' These two types fall through without raising anything.
                    Case SAPbouiCOM.BoEventTypes.et_MATRIX_LINK_PRESSED

                    Case SAPbouiCOM.BoEventTypes.et_MATRIX_COLLAPSE_PRESSED

                End Select
            End If

            ' _SearchUID is set only once GetSearchItem has run, that is after the first focus
            ' change with ShowSearchIconOnGotFocus set. A click on the icon raises et_SEARCH_CLICK
            ' even when the edit item itself is disabled.
            If pVal.ItemUID = Me._SearchUID Then
                If pVal.EventType = SAPbouiCOM.BoEventTypes.et_CLICK Then
                    RaiseEvent et_SEARCH_CLICK(FormUID, pVal, BubbleEvent)
                End If
            End If

            ' Form resize is a form-level event, so it is tested outside the item match.
            ' ResizeEditTextControl returns at once when Dock is None.
            If pVal.ActionSuccess AndAlso _
               pVal.EventType = SAPbouiCOM.BoEventTypes.et_FORM_RESIZE Then
                Me.ResizeEditTextControl()
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Computes the docked rectangle and writes it to the live item. The parent control is late
    ''' bound, so it must expose SBOForm, and its own parent, when present, must expose SBOItem and
    ''' Dock. With no grandparent the form is the reference area; otherwise the grandparent's item
    ''' is.
    ''' </summary>
    Private Sub ResizeEditTextControl()
        If Me.Dock = DockStyle.None Then
            Return
        End If

        Dim TopTemp As Integer
        Dim LeftTemp As Integer
        Dim WidthTemp As Integer
        Dim HeightTemp As Integer

        ' Within this block .Parent is the parent's parent, not Me.Parent.
        With CObj(Me.Parent)
            Select Case Me.Dock
                ' Keeps the item's current height and spans the reference width. Inside a
                ' container it is inset 3 down, 2 right and 4 narrower, so a container item at
                ' Left 20 and Width 300 gives Left 22 and Width 296.
                Case DockStyle.Top
                    If (.Parent Is Nothing) Then
                        TopTemp = 0
                        LeftTemp = 0
                        HeightTemp = Me._Item.Height
                        WidthTemp = .SBOForm.Width
                    Else
                        TopTemp = .Parent.SBOItem.Top + 3
                        LeftTemp = .Parent.SBOItem.Left + 2
                        HeightTemp = Me._Item.Height
                        WidthTemp = .Parent.SBOItem.Width - 4
                    End If

                ' Keeps the item's width and takes the full reference height, reduced by 5 inside
                ' a container.
                Case DockStyle.Left
                    If (.Parent Is Nothing) Then
                        TopTemp = 0
                        LeftTemp = 0
                        HeightTemp = .SBOForm.Height
                        WidthTemp = Me._Item.Width
                    Else
                        TopTemp = .Parent.SBOItem.Top + 3
                        LeftTemp = .Parent.SBOItem.Left + 2
                        HeightTemp = .Parent.SBOItem.Height - 5
                        WidthTemp = Me._Item.Width
                    End If

                ' With no grandparent, a form 500 wide and an item 80 wide give Left 420 and a
                ' height of the form height minus 26.
                Case DockStyle.Right
                    If (.Parent Is Nothing) Then
                        TopTemp = 0
                        LeftTemp = .SBOForm.Width - Me._Item.Width
                        HeightTemp = .SBOForm.Height - 26
                        WidthTemp = Me._Item.Width
                    Else
                        TopTemp = .Parent.SBOItem.Top + 3
                        HeightTemp = .Parent.SBOItem.Height - 7
                        WidthTemp = Me._Item.Width

                        ' With a grandparent 300 wide and an item 80 wide, Left is 288 when the
                        ' grandparent's Dock is None and 217 otherwise.
                        If .Parent.Dock = DockStyle.None Then
                            LeftTemp = .Parent.SBOItem.Width - Me._Item.Width + 68
                        Else
                            LeftTemp = .Parent.SBOItem.Width - Me._Item.Width - 3
                        End If
                    End If

                ' With no grandparent, a form 400 high and an item 14 high give Top 360.
                ' QuebraAutomaticaLinha then trims the height by 2 and the width by 9.
                Case DockStyle.Bottom
                    If (.Parent Is Nothing) Then
                        TopTemp = .SBOForm.Height - 26 - Me._Item.Height
                        LeftTemp = 0
                        HeightTemp = Me._Item.Height
                        WidthTemp = .SBOForm.Width

                        If Me.QuebraAutomaticaLinha Then
                            HeightTemp -= 2
                            WidthTemp -= 9
                        End If
                    Else
                        ' Measured from the grandparent item's height alone, not its Top: a height
                        ' of 200 and an item height of 14 give Top 202.
                        TopTemp = .Parent.SBOItem.Height - Me._Item.Height + 16
                        LeftTemp = .Parent.SBOItem.Left + 3
                        HeightTemp = Me._Item.Height
                        WidthTemp = .Parent.SBOItem.Width - 6

                        If Me.QuebraAutomaticaLinha Then
                            HeightTemp -= 2
                            WidthTemp -= 9
                        End If
                    End If

                ' Takes the whole reference area, with the same insets as Top and Left inside a
                ' container.
                Case DockStyle.Fill
                    If (.Parent Is Nothing) Then
                        TopTemp = 0
                        LeftTemp = 0
                        HeightTemp = .SBOForm.Height - 26
                        WidthTemp = .SBOForm.Width
                    Else
                        TopTemp = .Parent.SBOItem.Top + 3
                        LeftTemp = .Parent.SBOItem.Left + 2
                        HeightTemp = .Parent.SBOItem.Height - 5
                        WidthTemp = .Parent.SBOItem.Width - 4
                    End If
            End Select
        End With

        ' Only the item's own Height or Width carries over, depending on the dock side; the other
        ' three values are recomputed from the reference area on every call.
        Me._Item.Top = TopTemp
        Me._Item.Left = LeftTemp
        Me._Item.Width = WidthTemp
        Me._Item.Height = HeightTemp
    End Sub

    ''' <summary>
    ''' Raised for clicks on the search picture item, regardless of the edit item's enabled state.
    ''' </summary>
    <Category("SBO Event"), _
    Description("Evento do SBO Item")> _
    Public Event et_SEARCH_CLICK As ApplicationAdapter.SBOItemEvent

    ''' <summary>
    ''' Finds or creates the picture item and shows or hides it. Any failure during lookup or
    ''' creation is written to the console and otherwise ignored, so focus handling continues.
    ''' </summary>
    Private Sub SetSearchIconVisible(ByVal Value As Boolean)
        Try
            Dim SearchUID As String = Helpers.SearchHelper.GetSearchIconUID(Me.UniqueID)
            Dim SearchItem As SAPbouiCOM.Item
            SearchItem = Me.GetSearchItem(SearchUID)
            SearchItem.Visible = Value
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' UID of the search picture, recorded on each lookup so the event handler can recognise clicks
    ''' on it. It is cleared in Dispose.
    ''' </summary>
    Private _SearchUID As String

    ''' <summary>
    ''' Items.Item throws when the UID is not on the form, so the catch path creates the picture on
    ''' first use and later calls return the existing one.
    ''' </summary>
    Private Function GetSearchItem(ByVal SearchUID As String) As SAPbouiCOM.Item
        Me._SearchUID = SearchUID
        Try
            Return Me.SBOForm.Items.Item(SearchUID)
        Catch
            Dim SearchItem As SAPbouiCOM.Item = Me.SBOForm.Items.Add(SearchUID, SAPbouiCOM.BoFormItemTypes.it_PICTURE)
            SearchItem.FromPane = Me.SBOItem.FromPane
            SearchItem.ToPane = Me.SBOItem.ToPane
            ' A 10 by 10 picture beside the edit: an edit at Left 100, Width 80 and Top 40 gets
            ' the icon at Left 182 and Top 42, on the same panes.
            SearchItem.Height = 10
            SearchItem.Width = 10
            SearchItem.Top = Me.SBOItem.Top + 2
            SearchItem.Left = Me.SBOItem.Left + Me.SBOItem.Width + 2
            Dim SAPPictureBox As SAPbouiCOM.IPictureBox = SearchItem.Specific
            SAPPictureBox.Picture = Helpers.SearchHelper.GetSearchIconFileName

            Return SearchItem
        End Try
    End Function

#Region "Atributos não compatíveis com o SAPbo"

    ''' <summary>
    ''' The members in this region hide TextBox members from the property grid and mark them
    ''' obsolete, so code that uses them through this type gets a compiler warning. Most are
    ''' shadowed read-only, leaving only BorderStyle, Multiline and TabIndex settable.
    ''' </summary>
    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AccessibleDescription() As String
        Get
            Return MyBase.AccessibleDescription
        End Get
    End Property

    <Browsable(False), _
    Localizable(False), _
    Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AccessibleName() As String
        Get
            Return MyBase.AccessibleName
        End Get
    End Property

    <Browsable(False), _
   Localizable(False), _
   Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AccessibleRole() As String
        Get
            Return CType(MyBase.AccessibleRole, String)
        End Get
    End Property

    <Browsable(False), _
    Localizable(False), _
    Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property CausesValidation() As Boolean
        Get
            Return MyBase.CausesValidation
        End Get
    End Property

    <Browsable(False), _
    Localizable(False), _
    Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property Tag() As Object
        Get
            Return MyBase.Tag
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property DataBindings() As Windows.Forms.ControlBindingsCollection
        Get
            Return MyBase.DataBindings
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AutoSize() As Boolean
        Get
            Return MyBase.AutoSize
        End Get
    End Property

    <Browsable(False), _
    Localizable(False), _
    Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property Margin() As Windows.Forms.Padding
        Get
            Return MyBase.Margin
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property MaximumSize() As Size
        Get
            Return MyBase.MaximumSize
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property MinimumSize() As Size
        Get
            Return MyBase.MinimumSize
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property Padding() As Windows.Forms.Padding
        Get
            Return MyBase.Padding
        End Get
    End Property

    <Browsable(False), _
 Localizable(False), _
 Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AllowDrop() As Boolean
        Get
            Return MyBase.AllowDrop
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property ContextMenuStrip() As Windows.Forms.ContextMenuStrip
        Get
            Return MyBase.ContextMenuStrip
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property DoubleBuffered() As Boolean
        Get
            Return MyBase.DoubleBuffered
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property ImeMode() As Windows.Forms.ImeMode
        Get
            Return MyBase.ImeMode
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property BackgroundImage() As Image
        Get
            Return MyBase.BackgroundImage
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property BackgroundImageLayout() As Windows.Forms.ImageLayout
        Get
            Return MyBase.BackgroundImageLayout
        End Get
    End Property

    <Browsable(False), _
    Localizable(False), _
    Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property Cursor() As Cursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property Font() As Drawing.Font
        Get
            Return MyBase.Font
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property RightToLeft() As Windows.Forms.RightToLeft
        Get
            Return MyBase.RightToLeft
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property UseWaitCursor() As Boolean
        Get
            Return MyBase.UseWaitCursor
        End Get
    End Property

    ''' <summary>
    ''' Stays settable, so the border value assigned in the constructor can still be changed through
    ''' this type.
    ''' </summary>
    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows Property BorderStyle() As Windows.Forms.BorderStyle
        Get
            Return MyBase.BorderStyle
        End Get
        Set(ByVal value As Windows.Forms.BorderStyle)
            MyBase.BorderStyle = value
        End Set
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property Lines() As String()
        Get
            Return MyBase.Lines
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property TextAlign() As Windows.Forms.HorizontalAlignment
        Get
            Return MyBase.TextAlign
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AutoCompleteCustomSource() As Windows.Forms.AutoCompleteStringCollection
        Get
            Return MyBase.AutoCompleteCustomSource
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AcceptsTab() As Boolean
        Get
            Return MyBase.AcceptsTab
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property CharacterCasing() As Windows.Forms.CharacterCasing
        Get
            Return MyBase.CharacterCasing
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property HideSelection() As Boolean
        Get
            Return MyBase.HideSelection
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property MaxLength() As Integer
        Get
            Return MyBase.MaxLength
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AutoCompleteMode() As Windows.Forms.AutoCompleteMode
        Get
            Return MyBase.AutoCompleteMode
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AutoCompleteSource() As Windows.Forms.AutoCompleteSource
        Get
            Return MyBase.AutoCompleteSource
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property Anchor() As Windows.Forms.AnchorStyles
        Get
            Return MyBase.Anchor
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property AcceptsReturn() As Boolean
        Get
            Return MyBase.AcceptsReturn
        End Get
    End Property

    ''' <summary>
    ''' Uses Overloads rather than Shadows and stays settable; the constructor turns it on for the
    ''' preview.
    ''' </summary>
    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Overloads Property Multiline() As Boolean
        Get
            Return MyBase.Multiline
        End Get
        Set(ByVal value As Boolean)
            MyBase.Multiline = value
        End Set
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property PasswordChar() As Char
        Get
            Return MyBase.PasswordChar
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property [ReadOnly]() As Boolean
        Get
            Return MyBase.ReadOnly
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property ShortcutsEnabled() As Boolean
        Get
            Return MyBase.ShortcutsEnabled
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows Property TabIndex() As Integer
        Get
            Return MyBase.TabIndex
        End Get
        Set(ByVal value As Integer)
            MyBase.TabIndex = value
        End Set
    End Property

    <Browsable(False), _
    Localizable(False), _
    Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property TabStop() As Boolean
        Get
            Return MyBase.TabStop
        End Get
    End Property

    <Browsable(False), _
     Localizable(False), _
     Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property UseSystemPasswordChar() As Boolean
        Get
            Return MyBase.UseSystemPasswordChar
        End Get
    End Property


    <Browsable(False), _
    Localizable(False), _
    Obsolete("Não compatível com SAPbo")> _
    Public Shadows ReadOnly Property WordWrap() As Boolean
        Get
            Return MyBase.WordWrap
        End Get
    End Property

#End Region

#Region "Implements IDisposable"

    ''' <summary>
    ''' Read by Dispose so it runs only once, and by the item event handler so late events are
    ''' ignored.
    ''' </summary>
    Private _Disposed As Boolean = False

    ''' <summary>
    ''' Only the managed path clears references; clearing _SBOApplicationWithEvents unhooks the
    ''' ItemEvent handler. The flag is set before the base call, so a re-entrant Dispose returns
    ''' early.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If _Disposed Then
            Return
        End If

        If disposing Then
            Me._SBOApplicationWithEvents = Nothing
            Me._SearchUID = Nothing
            Me._Item = Nothing
            Me._EditText = Nothing
            Me._DesignerItem = Nothing
            Me._DesignerEditText = Nothing
            Me._Form = Nothing
            Me._SBOApplication = Nothing
        End If

        _Disposed = True

        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Public parameterless overload so callers can release the SBO references directly.
    ''' SuppressFinalize follows because the cleanup has already run.
    ''' </summary>
    Public Overloads Sub Dispose()

        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

End Namespace
