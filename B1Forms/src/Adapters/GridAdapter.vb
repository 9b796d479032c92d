Option Explicit On

Imports B1.Forms.Interfaces
Imports SAPbobsCOM
Imports SAPbouiCOM
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace Adapters

    ''' <summary>
    ''' Classe que abstrai um controle Grid.
    ''' </summary>
    <DefaultEvent("et_CLICK")> _
    Public Class GridAdapter
        Inherits Control

#Region "Variáveis de Instancia"

        ''' <summary>
        ''' Before loading, this is the SBOItem made in the constructor, so Height, Left, Top,
        ''' Width, UniqueID, Type and Specific read from that object. LoadControlSBO and
        ''' LoadControlSBOByPanel replace it with the form's item.
        ''' </summary>
        Private _Item As SAPbouiCOM.IItem
        ''' <summary>
        ''' Returned by SBOGrid and used directly by Fill. It holds the grid made in the constructor
        ''' until a load method sets it to the Specific of the form item.
        ''' </summary>
        Private _Grid As SAPbouiCOM.IGrid

        ''' <summary>
        ''' Every designer setter writes here. This object is separate from _Item until loading, so
        ''' a setter called before loading leaves _Item unchanged. For example, setting Size before
        ''' loading does not change what Height returns. After loading, this field points to the
        ''' same object as _Item.
        ''' </summary>
        Private _DesignerItem As SAPbouiCOM.IItem
        ''' <summary>
        ''' This pairs with _DesignerItem. CollapseLevel, SelectionMode and DataTable write here,
        ''' and LoadGrid copies them to the form's grid when a new item is created.
        ''' </summary>
        Private _DesignerGrid As SAPbouiCOM.IGrid


        ''' <summary>
        ''' Set by both load methods and read by SBOForm, by the event filter and by Fill. It is
        ''' Nothing before the control is loaded and after Dispose(True).
        ''' </summary>
        Private _Form As SAPbouiCOM.IForm
        ''' <summary>
        ''' This is taken from ApplicationAdapter on each load. SetWithEvents only copies it into
        ''' the WithEvents field when that flag is on.
        ''' </summary>
        Private _SBOApplication As SAPbouiCOM.Application

        ''' <summary>
        ''' The ItemEvent handler is attached only while this field holds an object. It is assigned
        ''' only in SetWithEvents and cleared in Dispose(True).
        ''' </summary>
        Private WithEvents _SBOApplicationWithEvents As SAPbouiCOM.Application

        ''' <summary>
        ''' SetWithEvents reads this flag only during a load call, so it must be set True before
        ''' LoadControlSBO for any event to be raised.
        ''' </summary>
        Private _WithEvents As Boolean = False

        ''' <summary>
        ''' Set once by Dispose(Boolean). The ItemEvent handler and Dispose both test it, so neither
        ''' runs its work twice.
        ''' </summary>
        Private _Disposed As Boolean = False

#End Region

        ''' <summary>
        ''' Designer-time settings go into the designer objects created here until LoadControlSBO
        ''' replaces them with the screen item.
        ''' </summary>
        Public Sub New()

            'Init Variables
            _Item = New SBOItem()
            ' The screen item does not exist yet, so these placeholders let the read-only item and
            ' grid properties return a value before loading.
            _Grid = New SBOGrid()

            _DesignerItem = New SBOItem()
            ' These separate objects hold everything set in the designer until a load method
            ' copies them to the form item.
            _DesignerGrid = New SBOGrid()

            ' MyBase is needed because BackColor is shadowed by an Integer property that writes to
            ' the designer item. This gray only shows the control on the WinForms design surface.
            MyBase.BackColor = Color.Gray

        End Sub

        ''' <summary>
        ''' Call this once, after Name is set and SBOForm exists. The steps run in order: the
        ''' application is saved, events are hooked, and then the item is looked up by Name. If no
        ''' item is found, a grid item is created and the designer settings are copied onto it. If
        ''' one is found, that item is reused. In both cases the control is then registered for
        ''' recycling under the form's UniqueID.
        ''' </summary>
        Overloads Sub LoadControlSBO(ByVal SBOForm As SAPbouiCOM.IForm)

            'Save Form and Application
            _SBOApplication = ApplicationAdapter.GetApplication()
            ' Stored before SetWithEvents and the lookup, because the event filter and Fill both
            ' read SBOForm.
            _Form = SBOForm

            'Realiza a criação do objeto WithEvents
            SetWithEvents()

            'Verifica se o objeto já está instanciado ou não
            Dim existingItem As Object = ApplicationAdapter.GetItem(SBOForm, Me.Name)
            ' When an item with this Name already exists on the form, none of the designer
            ' settings are copied. The existing item keeps its own layout and grid settings.
            If existingItem Is Nothing Then

                'Create Objects
                _Item = SBOForm.Items.Add(Me.Name, BoFormItemTypes.it_GRID)
                ' The new item was added as it_GRID, so its Specific can be cast to IGrid.
                _Grid = CType(_Item.Specific, IGrid)

                'Copy Properties
                LoadProperties(_DesignerItem, _Item)
                ' LoadGrid runs after LoadProperties. It copies SelectionMode, CollapseLevel and
                ' any DataTable.
                LoadGrid(_DesignerGrid, _Grid)

                'Desenhar o Objeto
                _DesignerItem = _Item
                ' From here on, the designer setters act on the screen grid itself. For example,
                ' setting Visible after loading changes the form item at once.
                _DesignerGrid = _Grid


            Else

                'Object is instanciated
                _Item = CType(existingItem, IItem)
                ' The existing item is assumed to be a grid. If its Specific does not implement
                ' IGrid, the cast throws.
                _Grid = CType(_Item.Specific, IGrid)

                _DesignerItem = _Item
                ' The designer settings held until now are dropped here, because the existing item
                ' was never updated from them.
                _DesignerGrid = _Grid

            End If

            'Recycle Control 
            ApplicationAdapter.RegisterToRecycle(Me, _Form.UniqueID)

        End Sub

        ''' <summary>
        ''' Same as LoadControlSBO, but a new item is moved by InitLeft and InitTop and bound to
        ''' CurrentPane.
        ''' </summary>
        Overloads Sub LoadControlSBOByPanel(ByVal SBOForm As SAPbouiCOM.IForm, _
                                            ByVal CurrentPane As Integer, _
                                            ByVal InitLeft As Integer, ByVal InitTop As Integer)

            'Save Form and Application
            _SBOApplication = ApplicationAdapter.GetApplication()
            ' The steps match LoadControlSBO. The only difference is in the branch that creates a
            ' new item.
            _Form = SBOForm

            'Realiza a criação do objeto WithEvents
            SetWithEvents()

            ' The lookup uses Me.Name, so two adapters with the same Name on one form share one
            ' screen item.
            Dim existingItem As Object = ApplicationAdapter.GetItem(SBOForm, Me.Name)

            'Verifica se o objeto já está instanciado ou não
            If existingItem Is Nothing Then

                'Coloca o objeto no painel selecionado
                _DesignerItem.Top = _DesignerItem.Top + InitTop
                ' The offsets are added to the designer position. For example, designer Top 20
                ' with InitTop 100 gives Top 120. This shift happens only when a new item is
                ' created, not when an existing item is reused.
                _DesignerItem.Left = _DesignerItem.Left + InitLeft

                'Create Objects
                _Item = SBOForm.Items.Add(Me.Name, BoFormItemTypes.it_GRID)
                ' The item is created after the offsets are applied, so LoadProperties copies the
                ' shifted Left and Top.
                _Grid = CType(_Item.Specific, IGrid)

                'Copy Properties
                LoadProperties(_DesignerItem, _Item)
                ' Both panes are set after LoadProperties because LoadProperties copies ToPane
                ' from the designer object. Setting them here makes CurrentPane take precedence,
                ' so the grid shows on that one panel only.
                _Item.FromPane = CurrentPane
                _Item.ToPane = CurrentPane
                ' Grid settings are copied last, after the pane and position are fixed.
                LoadGrid(_DesignerGrid, _Grid)

                'Desenhar o Objeto
                _DesignerItem = _Item
                ' Later setter calls now reach the screen item directly.
                _DesignerGrid = _Grid

            Else

                'Object is instanciated
                _Item = CType(existingItem, IItem)
                ' As in LoadControlSBO, InitLeft, InitTop and CurrentPane are ignored for an item
                ' that already exists.
                _Grid = CType(_Item.Specific, IGrid)

                _DesignerItem = _Item
                _DesignerGrid = _Grid

            End If

            'Recycle Control 
            ApplicationAdapter.RegisterToRecycle(Me, _Form.UniqueID)

        End Sub

        ''' <summary>
        ''' Realiza a copia das propriedades do objeto do Designer para o objeto instanciado.
        ''' </summary>
        Sub LoadProperties(ByVal DesignerObj As Object, ByVal ConcreteObj As Object)

            'Copy Properties
            ConcreteObj.AffectsFormMode = DesignerObj.AffectsFormMode
            ' Both parameters are Object, so every assignment here is late-bound and resolved at
            ' run time. A source or target without one of these members throws when the call runs.
            ConcreteObj.BackColor = DesignerObj.BackColor
            ConcreteObj.Description = DesignerObj.Description
            ConcreteObj.DisplayDesc = DesignerObj.DisplayDesc
            ConcreteObj.Enabled = DesignerObj.Enabled
            ConcreteObj.FontSize = DesignerObj.FontSize
            ConcreteObj.ForeColor = DesignerObj.ForeColor
            ConcreteObj.Height = DesignerObj.Height
            ' Left and Top are set separately and include any offset already added by
            ' LoadControlSBOByPanel.
            ConcreteObj.Left = DesignerObj.Left
            ConcreteObj.RightJustified = DesignerObj.RightJustified
            ConcreteObj.TextStyle = DesignerObj.TextStyle
            ConcreteObj.Top = DesignerObj.Top
            ' FromPane and ToPane are copied as set in the designer. LoadControlSBOByPanel
            ' overwrites both afterwards.
            ConcreteObj.FromPane = DesignerObj.FromPane
            ConcreteObj.ToPane = DesignerObj.ToPane
            ConcreteObj.Visible = DesignerObj.Visible
            ConcreteObj.Width = DesignerObj.Width
            ' An empty or missing LinkTo leaves the new item's LinkTo unchanged.
            If Not String.IsNullOrEmpty(DesignerObj.LinkTo) Then
                ConcreteObj.LinkTo = DesignerObj.LinkTo
            End If

        End Sub

        ''' <summary>
        ''' Realiza a copia das propriedades do objeto do Designer para o objeto instanciado.
        ''' </summary>
        Public Overloads Sub LoadGrid(ByVal DesignerObj As SAPbouiCOM.IGrid, ByVal ConcreteObj As SAPbouiCOM.IGrid)

            'Copy Properties
            ConcreteObj.SelectionMode = DesignerObj.SelectionMode
            ' Only SelectionMode and CollapseLevel are copied from the designer grid. Other grid
            ' settings keep the values of the new grid.
            ConcreteObj.CollapseLevel = DesignerObj.CollapseLevel

            'Load DataTable
            If Not DesignerObj.DataTable Is Nothing Then
                ' With no designer DataTable, the new grid keeps the DataTable it was created
                ' with. Fill can bind one later.
                ConcreteObj.DataTable = DesignerObj.DataTable
            End If

        End Sub

        ''' <summary>
        ''' When WithEvents is False, the field stays Nothing and no item events reach this control.
        ''' </summary>
        Private Sub SetWithEvents()
            ' The flag is read only at this moment, so changing WithEvents after loading has no
            ' effect until the next load call.
            If [WithEvents] Then
                _SBOApplicationWithEvents = _SBOApplication
            End If
        End Sub

        ''' <summary>
        ''' Habilita ou não o uso do objeto SBOApplication
        ''' </summary>
        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property [WithEvents]() As Boolean
            Get
                ' This is only read by SetWithEvents during a load call.
                Return _WithEvents
            End Get
            Set(ByVal value As Boolean)
                ' Stored only. It does not attach or detach the handler by itself.
                _WithEvents = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property SBOApplication() As SAPbouiCOM.Application
            Get
                ' Nothing until a load method runs, and cleared by Dispose(True).
                Return _SBOApplication
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
       Public ReadOnly Property SBOForm() As SAPbouiCOM.IForm
            Get
                ' Nothing until a load method runs. Fill and the event filter read it without
                ' checking for Nothing.
                Return _Form
            End Get
        End Property


        <Category("SBO Item"), Description("Propriedade do SBO Item")>
        Public Overloads ReadOnly Property SBOItem() As SAPbouiCOM.IItem
            Get
                ' Before loading, this returns the placeholder item from the constructor, not a
                ' form item.
                Return _Item
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")>
        Public Overloads Property Name As String
            Get
                ' Name is the item UID used both for the lookup on loading and for the event
                ' filter. Renaming after loading stops events for the existing item from being
                ' raised.
                Return MyBase.Name
            End Get
            Set(ByVal value As String)
                MyBase.Name = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")>
        Public Overloads ReadOnly Property UniqueID() As String
            Get
                ' Before loading, this reads the UniqueID of the placeholder item.
                Return _Item.UniqueID
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")>
        Public Overloads Property AffectsFormMode() As Boolean
            Get
                ' Before loading, this reads the designer value. After loading, it reads the
                ' screen item, because _DesignerItem then points to it.
                Return _DesignerItem.AffectsFormMode
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.AffectsFormMode = value
            End Set
        End Property


        <Category("SBO Item"), Description("Propriedade do SBO Item")>
        Public Overloads Property BackColor As Integer
            Get
                ' This Integer colour is passed to the item as it stands. It is not the WinForms
                ' colour of the design surface.
                Return _DesignerItem.BackColor
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.BackColor = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")>
       Public Overloads Property Description As String
            Get
                Return _DesignerItem.Description
            End Get
            Set(ByVal value As String)
                ' This value is copied to the new item by LoadProperties.
                _DesignerItem.Description = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")>
        Public Overloads Property DisplayDesc As Boolean
            Get
                Return _DesignerItem.DisplayDesc
            End Get
            Set(ByVal value As Boolean)
                ' This value is copied to the new item by LoadProperties.
                _DesignerItem.DisplayDesc = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")>
        Public Overloads Property Enabled() As Boolean
            Get
                Return _DesignerItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                ' This shadows Control.Enabled, so the WinForms control itself is never disabled
                ' by this setter.
                _DesignerItem.Enabled = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property FontSize() As Integer
            Get
                Return _DesignerItem.FontSize
            End Get
            Set(ByVal value As Integer)
                ' This value is copied to the new item by LoadProperties.
                _DesignerItem.FontSize = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property ForeColor() As Integer
            Get
                Return _DesignerItem.ForeColor
            End Get
            Set(ByVal value As Integer)
                ' This is an Integer colour that LoadProperties passes straight to the item.
                _DesignerItem.ForeColor = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property FromPane() As Integer
            Get
                ' LoadControlSBOByPanel replaces this value with CurrentPane on any item it
                ' creates.
                Return _DesignerItem.FromPane
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.FromPane = value
            End Set
        End Property

        ''' <summary>
        ''' Height, Left, Top and Width read from _Item, not from the designer object. Before
        ''' loading, they return the values of the object created in the constructor.
        ''' </summary>
        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads ReadOnly Property Height() As Integer
            Get
                ' This stays read-only. Size is the way to change it, through the designer item.
                Return _Item.Height
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads ReadOnly Property Left() As Integer
            Get
                ' Location is the way to change this value. It is read from _Item, so it shows the
                ' screen position only after loading.
                Return _Item.Left
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property LinkTo() As String
            Get
                ' An empty value is not copied by LoadProperties, so the new item keeps its own
                ' LinkTo.
                Return _DesignerItem.LinkTo
            End Get
            Set(ByVal value As String)
                _DesignerItem.LinkTo = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property RightJustified() As Boolean
            Get
                Return _DesignerItem.RightJustified
            End Get
            Set(ByVal value As Boolean)
                ' This value is copied to the new item by LoadProperties.
                _DesignerItem.RightJustified = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads ReadOnly Property Specific() As Object
            Get
                ' After loading, this is the same object that SBOGrid returns.
                Return _Item.Specific
            End Get
        End Property


        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property TextStyle() As SAPbouiCOM.BoTextStyle
            Get
                ' The designer value is cast back to BoTextStyle for the property grid.
                Return CType(_DesignerItem.TextStyle, BoTextStyle)
            End Get
            Set(ByVal value As SAPbouiCOM.BoTextStyle)
                _DesignerItem.TextStyle = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads ReadOnly Property Top() As Integer
            Get
                ' This is read from _Item, so before loading it does not reflect Location.
                Return _Item.Top
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property ToPane() As Integer
            Get
                Return _DesignerItem.ToPane
            End Get
            Set(ByVal value As Integer)
                ' As with FromPane, LoadControlSBOByPanel overrides this with CurrentPane.
                _DesignerItem.ToPane = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads ReadOnly Property Type() As SAPbouiCOM.BoFormItemTypes
            Get
                ' After either load path, this reads the type of the form item, which is it_GRID
                ' for a newly created one.
                Return _Item.Type
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property Visible() As Boolean
            Get
                Return _DesignerItem.Visible
            End Get
            Set(ByVal value As Boolean)
                ' The base Control.Visible is shadowed, so this only sets the screen item's
                ' visibility.
                _DesignerItem.Visible = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads ReadOnly Property Width() As Integer
            Get
                ' This is read from _Item, so before loading it does not reflect Size.
                Return _Item.Width
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property Size As Size
            Get
                ' The getter returns the WinForms size, which may differ from the screen item once
                ' that item is moved or resized elsewhere.
                Return MyBase.Size
            End Get
            Set(ByVal value As Size)
                ' The size is also written to the designer item so it reaches the screen grid
                ' through LoadProperties. A size of (300, 120) gives Width 300 and Height 120.
                MyBase.Size = value
                _DesignerItem.Height = value.Height
                _DesignerItem.Width = value.Width
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property Location As Point
            Get
                ' Only the WinForms location is returned. Any panel offset added at load time is
                ' not included.
                Return MyBase.Location
            End Get
            Set(ByVal value As Point)
                ' The location is also written to the designer item, e.g. (10, 40) gives Left 10
                ' and Top 40. After loading, this moves the screen item as well.
                MyBase.Location = value
                _DesignerItem.Left = value.X
                _DesignerItem.Top = value.Y
            End Set
        End Property

        <Category("SBO Grid"), Description("Propriedade do SBO Grid")> _
        Public ReadOnly Property SBOGrid() As SAPbouiCOM.IGrid
            Get
                ' Fill uses this field, so it must point to the screen grid before Fill is called.
                Return _Grid
            End Get
        End Property

        <Category("SBO Grid"), Description("Propriedade do SBO Grid")> _
        Public Property CollapseLevel() As Integer
            Get
                ' This value is copied to a new grid by LoadGrid.
                Return _DesignerGrid.CollapseLevel
            End Get
            Set(ByVal value As Integer)
                _DesignerGrid.CollapseLevel = value
            End Set
        End Property


        <Category("SBO Grid"), Description("Propriedade do SBO Grid")> _
        Public Property SelectionMode() As SAPbouiCOM.BoMatrixSelect
            Get
                Return _DesignerGrid.SelectionMode
            End Get
            Set(ByVal value As SAPbouiCOM.BoMatrixSelect)
                ' Fill always sets ms_Auto, so this designer value only lasts until the first
                ' Fill.
                _DesignerGrid.SelectionMode = value
            End Set
        End Property

        <Category("SBO Grid"), Description("Propriedade do SBO Grid")> _
        Public Property DataTable() As SAPbouiCOM.DataTable
            Get
                ' After loading, this is the screen grid's DataTable, which Fill replaces.
                Return _DesignerGrid.DataTable
            End Get
            Set(ByVal value As SAPbouiCOM.DataTable)
                ' Setting this before loading makes LoadGrid bind the table to the new grid.
                _DesignerGrid.DataTable = value
            End Set
        End Property

        ''' <summary>
        ''' These events are raised only by the ItemEvent handler, so they fire only when WithEvents
        ''' was True during loading.
        ''' </summary>
        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_CLICK As ApplicationAdapter.SBOItemEvent

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_COMBO_SELECT As ApplicationAdapter.SBOItemEvent

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_DOUBLE_CLICK As ApplicationAdapter.SBOItemEvent

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_GOT_FOCUS As ApplicationAdapter.SBOItemEvent

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_ITEM_PRESSED As ApplicationAdapter.SBOItemEvent

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_KEY_DOWN As ApplicationAdapter.SBOItemEvent

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_LOST_FOCUS As ApplicationAdapter.SBOItemEvent

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_RIGHT_CLICK As ApplicationAdapter.SBOItemEvent

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_VALIDATE As ApplicationAdapter.SBOItemEvent

        ''' <summary>
        ''' Raised only for events whose type is et_ALL_EVENTS, as the handler's select shows.
        ''' </summary>
        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_ALL_EVENTS As ApplicationAdapter.SBOItemEvent

        ''' <summary>
        ''' Every adapter with WithEvents on receives every item event of the whole application, so
        ''' the handler first checks the form UID and the item name and passes on only the events
        ''' for this grid.
        ''' </summary>
        Private Sub _SBOApplicationWithEvents_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplicationWithEvents.ItemEvent

            ' Dispose(False) leaves the WithEvents field set, so the handler can still run after
            ' disposal. It must return before touching SBOForm, which may already be Nothing.
            If (Me._Disposed) Then
                ' Returning here also drops the event without raising anything to listeners.
                Return
            End If

            ' Both checks must match. For example, an event from form F1 for item grid1 passes
            ' only if this adapter was loaded on F1 and its Name is grid1. Events for other items
            ' on the same form are ignored.
            If FormUID = Me.SBOForm.UniqueID AndAlso pVal.ItemUID = Me.Name Then

                'Apply Filter By Item
                Select Case pVal.EventType


                    Case BoEventTypes.et_CLICK
                        ' FormUID, pVal and BubbleEvent are passed to listeners unchanged.
                        RaiseEvent et_CLICK(FormUID, pVal, BubbleEvent)


                    Case BoEventTypes.et_COMBO_SELECT
                        RaiseEvent et_COMBO_SELECT(FormUID, pVal, BubbleEvent)


                    Case BoEventTypes.et_DOUBLE_CLICK
                        RaiseEvent et_DOUBLE_CLICK(FormUID, pVal, BubbleEvent)


                    Case BoEventTypes.et_GOT_FOCUS
                        RaiseEvent et_GOT_FOCUS(FormUID, pVal, BubbleEvent)


                    Case BoEventTypes.et_ITEM_PRESSED
                        RaiseEvent et_ITEM_PRESSED(FormUID, pVal, BubbleEvent)


                    Case BoEventTypes.et_KEY_DOWN
                        RaiseEvent et_KEY_DOWN(FormUID, pVal, BubbleEvent)


                    Case BoEventTypes.et_LOST_FOCUS
                        RaiseEvent et_LOST_FOCUS(FormUID, pVal, BubbleEvent)


                    ' Link and collapse presses are matched but raise no event, so code using this
                    ' control never sees them.
                    Case BoEventTypes.et_MATRIX_LINK_PRESSED

                    ' An empty Case still stops the Select, so no later branch runs for these
                    ' types.
                    Case BoEventTypes.et_MATRIX_COLLAPSE_PRESSED

                    Case BoEventTypes.et_RIGHT_CLICK
                        RaiseEvent et_RIGHT_CLICK(FormUID, pVal, BubbleEvent)


                    Case BoEventTypes.et_VALIDATE
                        RaiseEvent et_VALIDATE(FormUID, pVal, BubbleEvent)


                    ' et_ALL_EVENTS is raised only when the incoming type is itself et_ALL_EVENTS,
                    ' not once for every event.
                    Case BoEventTypes.et_ALL_EVENTS
                        ' Any event type not listed in this Select is dropped without being
                        ' raised.
                        RaiseEvent et_ALL_EVENTS(FormUID, pVal, BubbleEvent)


                End Select

            End If

        End Sub


        ''' <summary>
        ''' These base members are shadowed read-only and hidden from the property grid because the
        ''' screen item does not support them.
        ''' </summary>
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AccessibleDescription As String
            Get
                ' Shadowing makes these members read-only only through this type. Through a
                ' Control reference, the base members can still be set.
                Return MyBase.AccessibleDescription
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AccessibleName As String
            Get
                Return MyBase.AccessibleName
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AccessibleRole As String
            Get
                Return MyBase.AccessibleRole
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property CausesValidation As Boolean
            Get
                Return MyBase.CausesValidation
            End Get
        End Property

        ''' <summary>
        ''' Tag cannot be assigned through a GridAdapter reference, and callers that read it get an
        ''' obsolete warning.
        ''' </summary>
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Tag As System.Object
            Get
                Return MyBase.Tag
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property DataBindings As System.Windows.Forms.ControlBindingsCollection
            Get
                Return MyBase.DataBindings
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Margin As System.Windows.Forms.Padding
            Get
                Return MyBase.Margin
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property MaximumSize As System.Drawing.Size
            Get
                Return MyBase.MaximumSize
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property MinimumSize As System.Drawing.Size
            Get
                Return MyBase.MinimumSize
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Padding As System.Windows.Forms.Padding
            Get
                Return MyBase.Padding
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property DoubleBuffered As Boolean
            Get
                Return MyBase.DoubleBuffered
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property ImeMode As System.Windows.Forms.ImeMode
            Get
                Return MyBase.ImeMode
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property BackgroundImage As System.Drawing.Image
            Get
                Return MyBase.BackgroundImage
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property BackgroundImageLayout As System.Windows.Forms.ImageLayout
            Get
                Return MyBase.BackgroundImageLayout
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Cursor As System.Windows.Forms.Cursor
            Get
                Return MyBase.Cursor
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Font As System.Drawing.Font
            Get
                Return MyBase.Font
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property RightToLeft As System.Windows.Forms.RightToLeft
            Get
                Return MyBase.RightToLeft
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property UseWaitCursor As Boolean
            Get
                Return MyBase.UseWaitCursor
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Anchor As System.Windows.Forms.AnchorStyles
            Get
                Return MyBase.Anchor
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property Dock As System.Windows.Forms.DockStyle
            Get
                Return MyBase.Dock
            End Get
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads Property TabIndex As Integer
            Get
                ' Unlike the other hidden members, TabIndex stays writable and passes straight to
                ' the base control.
                Return MyBase.TabIndex
            End Get
            Set(value As Integer)
                MyBase.TabIndex = value
            End Set
        End Property
        <ComponentModel.Browsable(False)>
        <Localizable(False)>
        <ObsoleteAttribute("Não compatível com SAPbo")>
        Public Overloads ReadOnly Property TabStop As Boolean
            Get
                Return MyBase.TabStop
            End Get
        End Property

        ''' <summary>
        ''' The control must be loaded first, since SBOForm is Nothing before LoadControlSBO and
        ''' SBOGrid must be the screen grid for the cast to Grid.
        ''' </summary>
        Public Sub Fill(ByVal DataSourceName As String,
                        ByVal Items As IList)

            ' The current table is detached before a new one is built and bound.
            If Not Me.SBOGrid.DataTable Is Nothing Then
                ' The grid is detached from its current table before a new one is bound.
                Me.SBOGrid.DataTable = Nothing
            End If

            ' The row type comes from the list. For example, Customer() gives Customer and List(Of
            ' Customer) gives Customer. A non-generic IList that is not an array has no generic
            ' arguments, so index 0 throws. If Items is Nothing, GetType throws first.
            Using tableAdapter As New MVVM.Adapters.DataTableAdapter(Me.SBOForm,
                                                                   DataSourceName,
                                                                   If(Items.GetType().IsArray, Items.GetType().GetElementType(), Items.GetType().GenericTypeArguments(0)))

                'Create Table
                tableAdapter.Fill(Items, Nothing)
                ' The table is bound before the columns are configured, because the grid's columns
                ' come from its DataTable.
                Me.SBOGrid.DataTable = tableAdapter.DataTable

                'ConfigGrid
                tableAdapter.ConfigGridColumns(CType(Me.SBOGrid, SAPbouiCOM.Grid))
                ' This always overrides the SelectionMode set in the designer.
                Me.SBOGrid.SelectionMode = SAPbouiCOM.BoMatrixSelect.ms_Auto

                'Auto Resize
                Me.SBOGrid.AutoResizeColumns()


            End Using

        End Sub


        ''' <summary>
        ''' All cleanup runs at most once, guarded by _Disposed.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)

            If (Not Me._Disposed) Then

                If (disposing) Then
                    ' Assigning Nothing to a WithEvents field detaches the ItemEvent handler.
                    _SBOApplicationWithEvents = Nothing
                    ' All COM references are released only on an explicit Dispose. The finalizer
                    ' path leaves them set.
                    _Item = Nothing
                    _Grid = Nothing
                    _DesignerItem = Nothing
                    _DesignerGrid = Nothing
                    _Form = Nothing
                    _SBOApplication = Nothing
                End If

                ' This is set even when disposing is False, so the event handler stops at its
                ' first check.
                _Disposed = True

                ' The base is called inside the guard, so it too runs only once.
                MyBase.Dispose(disposing)

            End If

        End Sub

        Public Overloads Sub Dispose()
            ' Dispose(True) also clears the WithEvents field, which detaches the ItemEvent
            ' handler.
            Me.Dispose(True)
            ' The object is already disposed here, so there is no need for the finalizer to call
            ' Dispose(False) later.
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
