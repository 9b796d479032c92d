' Lets a SAP Business One button item be laid out as a Windows Forms button in the designer and
' then created or bound on a live SBO form. Before loading, the SBO-facing properties are held on
' placeholder item and button objects. LoadControlSBO or LoadControlSBOByPanel then either adds a
' new button item named after the control and copies those values onto it, or binds to an item of
' that name already on the form. On both paths the designer fields are then pointed at the live
' item, so later property writes go straight to SBO. When WithEvents is true at load time, item
' events for this form and item are re-raised as the et_* events, and Dispose drops every SBO
' reference and stops that forwarding.
Imports B1.Forms.Adapters
Imports B1.Forms.Interfaces
Imports SAPbouiCOM

Namespace Adapters
    ''' <summary>
    ''' Makes et_CLICK the event the Windows Forms designer wires up by default, for example when
    ''' the button is double-clicked in the designer.
    ''' </summary>
    <System.ComponentModel.DefaultEvent("et_CLICK")> Public Class ButtonAdapter
        Inherits System.Windows.Forms.Button
        ''' <summary>
        ''' Holds the live SBO item once loaded and a placeholder before that. Height, Left, Top,
        ''' Width, Type, UniqueID and Specific read from whichever object it holds at the time.
        ''' </summary>
        Private _Item As SAPbouiCOM.IItem
        ''' <summary>
        ''' Button-specific view of _Item, taken from _Item.Specific during loading.
        ''' </summary>
        Private _Button As SAPbouiCOM.IButton
        ''' <summary>
        ''' Holds the values set through the property grid before loading. Both load paths then
        ''' reassign it to the same object as _Item, so the read/write item properties below act on
        ''' the live SBO item from then on.
        ''' </summary>
        Private _DesignerItem As SAPbouiCOM.IItem
        ''' <summary>
        ''' Plays the same two-phase role as _DesignerItem for caption, image, button type and
        ''' ChooseFromListUID.
        ''' </summary>
        Private _DesignerButton As SAPbouiCOM.IButton
        Private _Form As SAPbouiCOM.IForm
        ''' <summary>
        ''' Set by both load methods whether or not events are wanted, and exposed through
        ''' SBOApplication.
        ''' </summary>
        Private _SBOApplication As SAPbouiCOM.Application
        ''' <summary>
        ''' This is the only field bound to the item-event handler. It stays Nothing unless
        ''' WithEvents was true when a load method ran. Setting it to Nothing in Dispose removes the
        ''' Handles subscription.
        ''' </summary>
        Private WithEvents _SBOApplicationWithEvents As SAPbouiCOM.Application
        ''' <summary>
        ''' Defaults to False, so a button forwards no SBO events unless the flag is set before
        ''' loading.
        ''' </summary>
        Private _WithEvents As Boolean = False
        ''' <summary>
        ''' Each event below is raised by the item-event handler for the BoEventTypes value of the
        ''' same name. That happens only for this form and this item, and only while the item is
        ''' enabled.
        ''' </summary>
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_CLICK As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_COMBO_SELECT As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_DOUBLE_CLICK As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_GOT_FOCUS As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_ITEM_PRESSED As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_KEY_DOWN As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_LOST_FOCUS As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_RIGHT_CLICK As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_VALIDATE As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), System.ComponentModel.Description("Evento do SBO Item")> Public Event et_ALL_EVENTS As ApplicationAdapter.SBOItemEvent

        ''' <summary>
        ''' Creates the control with placeholder objects so the property grid has somewhere to store
        ''' SBO values before any SBO form exists.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Both load paths replace all four of these references with the live item and its
            ' button. The placeholders do not survive loading.
            _Item = New Interfaces.SBOItem
            _Button = New Interfaces.SBOButton

            _DesignerItem = New Interfaces.SBOItem
            _DesignerButton = New Interfaces.SBOButton
            ' Sets only the Windows Forms height. _DesignerItem.Height is written solely by the
            ' Size setter, so this 20 does not reach SBO unless Size is assigned.
            MyBase.Height = 20
        End Sub

        ''' <summary>
        ''' Must run after the SBO form exists and after Name and WithEvents are set, because both
        ''' are read here. Name becomes the item UID, and WithEvents decides whether events are
        ''' forwarded.
        ''' </summary>
        Public Sub LoadControlSBO(ByVal SBOForm As SAPbouiCOM.IForm)
            _SBOApplication = ApplicationAdapter.GetApplication()
            _Form = SBOForm
            ' Event hookup happens before the item lookup, so forwarding is active on either
            ' branch.
            SetWithEvents()
            ' The control's Name serves as the SBO item UID, both here and in the event filter. A
            ' Nothing result is treated as no item with that UID on the form.
            Dim existingItem As Object = ApplicationAdapter.GetItem(SBOForm, Me.Name)
            If existingItem Is Nothing Then
                ' The new item gets Name as its UID and the button item type.
                _Item = _Form.Items.Add(Me.Name, BoFormItemTypes.it_BUTTON)

                ' Specific returns Object, so assigning it to IButton is a run-time conversion. It
                ' succeeds because the item was just added as it_BUTTON.
                _Button = _Item.Specific
                ' Copies the placeholder values onto the new item before the designer fields are
                ' repointed. Swapping this with the assignments below would copy the live item
                ' onto itself and lose the designer values.
                LoadProperties(_DesignerItem, _Item)
                LoadButton(_DesignerButton, _Button)

                ' From here on, setters such as Caption or Enabled write straight to the live SBO
                ' item.
                _DesignerItem = _Item
                _DesignerButton = _Button
            Else
                ' An item with this UID already exists, so nothing from the designer is copied.
                ' The form's item keeps its own layout and caption, and the placeholder values are
                ' discarded.
                _Item = existingItem
                _Button = _Item.Specific

                _DesignerItem = _Item
                _DesignerButton = _Button
            End If

            ' Runs after both branches, so this adapter and its form's UniqueID are passed to
            ' ApplicationAdapter.RegisterToRecycle whether the item was new or reused.
            ApplicationAdapter.RegisterToRecycle(Me, _Form.UniqueID)
        End Sub

        ''' <summary>
        ''' Same flow as LoadControlSBO, for items inside a panel. Position is offset by InitLeft
        ''' and InitTop, and the item is pinned to one pane of the form.
        ''' </summary>
        Public Sub LoadControlSBOByPanel(ByVal SBOForm As SAPbouiCOM.IForm, ByVal CurrentPane As Integer, ByVal InitLeft As Integer, ByVal InitTop As Integer)
            _SBOApplication = ApplicationAdapter.GetApplication()
            _Form = SBOForm
            SetWithEvents()
            Dim existingItem As Object = ApplicationAdapter.GetItem(SBOForm, Me.Name)
            If existingItem Is Nothing Then
                ' The offsets change the placeholder before its values are copied. For example,
                ' designer Top 10 with InitTop 100 gives the new item Top 110. The existing-item
                ' branch applies no offset.
                _DesignerItem.Top = _DesignerItem.Top + InitTop
                _DesignerItem.Left = _DesignerItem.Left + InitLeft
                _Item = _Form.Items.Add(Me.Name, BoFormItemTypes.it_BUTTON)

                _Button = _Item.Specific
                LoadProperties(_DesignerItem, _Item)
                ' These assignments follow LoadProperties so that CurrentPane overrides the
                ' FromPane and ToPane copied from the designer. For example, designer panes 0..0
                ' with CurrentPane 2 become 2..2, and the item shows only while the form's pane
                ' level is 2.
                _Item.FromPane = CurrentPane
                _Item.ToPane = CurrentPane
                LoadButton(_DesignerButton, _Button)

                _DesignerItem = _Item
                _DesignerButton = _Button
            Else
                _Item = existingItem
                _Button = _Item.Specific

                _DesignerItem = _Item
                _DesignerButton = _Button
            End If

            ApplicationAdapter.RegisterToRecycle(Me, _Form.UniqueID)
        End Sub

        ''' <summary>
        ''' Both parameters are Object, so every member access is late-bound and resolved at run
        ''' time. That lets one routine copy from a placeholder to a live IItem. If the source or
        ''' target lacks one of these members, an exception is raised partway through, and the
        ''' members before it stay copied.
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
            ConcreteObj.LinkTo = DesignerObj.LinkTo
            ConcreteObj.RightJustified = DesignerObj.RightJustified
            ConcreteObj.TextStyle = DesignerObj.TextStyle
            ConcreteObj.Top = DesignerObj.Top
            ConcreteObj.FromPane = DesignerObj.FromPane
            ConcreteObj.ToPane = DesignerObj.ToPane
            ConcreteObj.Visible = DesignerObj.Visible
            ConcreteObj.Width = DesignerObj.Width

        End Sub

        ''' <summary>
        ''' Copies only caption, image and button type onto the new button. ChooseFromListUID is not
        ''' among them.
        ''' </summary>
        Public Sub LoadButton(ByVal DesignerObj As SAPbouiCOM.IButton, ByVal ConcreteObj As SAPbouiCOM.IButton)
            ConcreteObj.Caption = DesignerObj.Caption
            ConcreteObj.Image = DesignerObj.Image
            ConcreteObj.Type = DesignerObj.Type
        End Sub

        ''' <summary>
        ''' Only assigns and never clears. Setting WithEvents to False after loading does not detach
        ''' the handler; only Dispose does.
        ''' </summary>
        Private Sub SetWithEvents()
            If Me.[WithEvents] Then
                _SBOApplicationWithEvents = _SBOApplication
            End If
        End Sub
#Region "SBO Item Properties"
        ''' <summary>
        ''' Read only by SetWithEvents during a load call, so changes made after loading have no
        ''' effect on forwarding.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property [WithEvents]() As Boolean
            Get
                Return _WithEvents
            End Get
            Set(ByVal value As Boolean)
                _WithEvents = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public ReadOnly Property SBOApplication() As SAPbouiCOM.Application
            Get
                Return _SBOApplication
            End Get
        End Property

        ''' <summary>
        ''' Holds the form passed to the last load call. The event handler compares its UniqueID
        ''' with the incoming FormUID.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public ReadOnly Property SBOForm() As SAPbouiCOM.IForm
            Get
                Return _Form
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> _
            Public ReadOnly Property SBOItem() As IItem
            Get
                Return _Item
            End Get
        End Property

        ''' <summary>
        ''' Shadows Control.Name so it shows under the SBO Item category. The value is used as the
        ''' item UID, so it has to be set before loading and must match the item for its events to
        ''' be delivered.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Shadows Property Name() As String
            Get
                Return MyBase.Name
            End Get
            Set(ByVal value As String)
                MyBase.Name = value
            End Set
        End Property

        ''' <summary>
        ''' Reads from _Item, so before loading it returns the placeholder's UniqueID rather than
        ''' that of a form item.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public ReadOnly Property UniqueID() As String
            Get
                Return _Item.UniqueID
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property AffectsFormMode() As Boolean
            Get
                ' Like the other read/write item properties here, this reads and writes
                ' _DesignerItem. Before loading, the value is stored for LoadProperties;
                ' afterwards it changes the live item immediately.
                Return _DesignerItem.AffectsFormMode
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.AffectsFormMode = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property BackColor() As Integer
            Get
                Return _DesignerItem.BackColor
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.BackColor = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property Description() As String
            Get
                Return _DesignerItem.Description
            End Get
            Set(ByVal value As String)
                _DesignerItem.Description = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property DisplayDesc() As Boolean
            Get
                Return _DesignerItem.DisplayDesc
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.DisplayDesc = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows Control.Enabled, so the Windows Forms button's own Enabled is not touched. The
        ''' value also gates the event handler, which drops every event while it is False.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Shadows Property Enabled() As Boolean
            Get
                Return _DesignerItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.Enabled = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property FontSize() As Integer
            Get
                Return _DesignerItem.FontSize
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.FontSize = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property ForeColor() As Integer
            Get
                Return _DesignerItem.ForeColor
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.ForeColor = value
            End Set
        End Property

        ''' <summary>
        ''' FromPane and ToPane are copied on load, but the panel loader overwrites both with
        ''' CurrentPane.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property FromPane() As Integer
            Get
                Return _DesignerItem.FromPane
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.FromPane = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the live item and has no setter. Height is written through Size, which stores it
        ''' on _DesignerItem and the base control.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public ReadOnly Shadows Property Height() As Integer
            Get
                Return _Item.Height
            End Get
        End Property

        ''' <summary>
        ''' Like Top, this reads _Item and cannot be set here. Location is the writable path for
        ''' position.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public ReadOnly Shadows Property Left() As Integer
            Get
                Return _Item.Left
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property LinkTo() As String
            Get
                Return _DesignerItem.LinkTo
            End Get
            Set(ByVal value As String)
                _DesignerItem.LinkTo = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property RightJustified() As Boolean
            Get
                Return _DesignerItem.RightJustified
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.RightJustified = value
            End Set
        End Property

        ''' <summary>
        ''' Returns whatever _Item.Specific yields: the placeholder's value before loading, and the
        ''' live button interface after.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public ReadOnly Property Specific() As Object
            Get
                Return _Item.Specific
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property TextStyle() As BoTextStyle
            Get
                Return _DesignerItem.TextStyle
            End Get
            Set(ByVal value As BoTextStyle)
                _DesignerItem.TextStyle = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public ReadOnly Shadows Property Top() As Integer
            Get
                Return _Item.Top
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Property ToPane() As Integer
            Get
                Return _DesignerItem.ToPane
            End Get
            Set(ByVal value As Integer)
                _DesignerItem.ToPane = value
            End Set
        End Property

        ''' <summary>
        ''' Gives the SBO item type, which is it_BUTTON once loaded. It is separate from ButtonType,
        ''' the button's own BoButtonTypes.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public ReadOnly Shadows Property Type() As BoFormItemTypes
            Get
                Return _Item.Type
            End Get
        End Property

        ''' <summary>
        ''' Shadows Control.Visible, so only the SBO item's visibility changes. The Windows Forms
        ''' control shown in the designer is unaffected.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Shadows Property Visible() As Boolean
            Get
                Return _DesignerItem.Visible
            End Get
            Set(ByVal value As Boolean)
                _DesignerItem.Visible = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Shadows ReadOnly Property Width() As Integer
            Get
                Return _Item.Width
            End Get
        End Property

        ''' <summary>
        ''' Keeps the designer surface and the SBO item the same size. For example, Size (80, 19)
        ''' sets the base control and writes Height 19 and Width 80 to _DesignerItem, and after
        ''' loading that write resizes the live item.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Overloads Property Size() As Drawing.Size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal value As Drawing.Size)
                MyBase.Size = value
                _DesignerItem.Height = value.Height
                _DesignerItem.Width = value.Width
            End Set
        End Property

        ''' <summary>
        ''' Maps X to Left and Y to Top. For example, Location (5, 40) stores Left 5 and Top 40, and
        ''' LoadControlSBOByPanel then adds InitLeft and InitTop to those values.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), System.ComponentModel.Description("Propriedade do SBO Item")> Public Overloads Property Location() As Drawing.Point
            Get
                Return MyBase.Location
            End Get
            Set(ByVal value As Drawing.Point)
                MyBase.Location = value
                _DesignerItem.Left = value.X
                _DesignerItem.Top = value.Y
            End Set
        End Property

#End Region
#Region "SBO Button Properties"
        ''' <summary>
        ''' Returns _Button, which is a placeholder until a load method has run.
        ''' </summary>
        <System.ComponentModel.Category("SBO Button"), System.ComponentModel.Description("Propriedade do SBO Button")> Public ReadOnly Property SBOButton() As SAPbouiCOM.IButton
            Get
                Return _Button
            End Get
        End Property

        ''' <summary>
        ''' Caption and Text share one value. Each writes the SBO caption and the base Text so the
        ''' designer surface shows the same string, and both getters return the SBO caption rather
        ''' than the base Text.
        ''' </summary>
        <System.ComponentModel.Category("SBO Button"), System.ComponentModel.Description("Propriedade do SBO Button")> Public Shadows Property Caption() As String
            Get
                Return _DesignerButton.Caption
            End Get
            Set(ByVal value As String)
                _DesignerButton.Caption = value
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Shadows Control.Text, so code that sets Text through this type also updates the SBO
        ''' caption.
        ''' </summary>
        <System.ComponentModel.Category("SBO Button"), System.ComponentModel.Description("Propriedade do SBO Button")> Public Shadows Property Text() As String
            Get
                Return _DesignerButton.Caption
            End Get
            Set(ByVal value As String)
                _DesignerButton.Caption = value
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Stored on the designer button and the live button, but not carried over by LoadButton
        ''' when a new item is created.
        ''' </summary>
        <System.ComponentModel.Category("SBO Button"), System.ComponentModel.Description("Propriedade do SBO Button")> Public Property ChooseFromListUID() As String
            Get
                Return _DesignerButton.ChooseFromListUID
            End Get
            Set(ByVal value As String)
                _DesignerButton.ChooseFromListUID = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Button"), System.ComponentModel.Description("Propriedade do SBO Button")> Public Property Image() As String
            Get
                Return _DesignerButton.Image
            End Get
            Set(ByVal value As String)
                _DesignerButton.Image = value
            End Set
        End Property

        ''' <summary>
        ''' Named ButtonType because Type already exposes the item type. It maps to the button's own
        ''' Type member.
        ''' </summary>
        <System.ComponentModel.Category("SBO Button"), System.ComponentModel.Description("Propriedade do SBO Button")> Public Property ButtonType() As BoButtonTypes
            Get
                Return _DesignerButton.Type
            End Get
            Set(ByVal value As BoButtonTypes)
                _DesignerButton.Type = value
            End Set
        End Property
#End Region
#Region "SBO Item Events"

        ''' <summary>
        ''' Receives every item event the application raises for every form once hooked, so the
        ''' checks below discard unrelated events before anything is raised.
        ''' </summary>
        Private Sub _SBOApplicationWithEvents_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplicationWithEvents.ItemEvent
            ' After Dispose the fields are Nothing. This guard returns before SBOForm is
            ' dereferenced.
            If _Disposed Then Return
            ' Both conditions must hold: the event's form UID must equal the loaded form's
            ' UniqueID, and the event's item UID must equal this control's Name.
            If FormUID = SBOForm.UniqueID AndAlso pVal.ItemUID = Me.Name Then
                ' After loading, _DesignerItem is the live item, so this reads the item's current
                ' Enabled state from SBO. While it is disabled, nothing is raised, including focus
                ' and key events.
                If _DesignerItem Is Nothing OrElse _DesignerItem.Enabled = False Then Return
                Select Case pVal.EventType
                    Case BoEventTypes.et_CLICK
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
                    Case BoEventTypes.et_RIGHT_CLICK
                        RaiseEvent et_RIGHT_CLICK(FormUID, pVal, BubbleEvent)
                    Case BoEventTypes.et_VALIDATE
                        RaiseEvent et_VALIDATE(FormUID, pVal, BubbleEvent)
                    ' Raised only when the event type is et_ALL_EVENTS itself. Other event types
                    ' do not also raise et_ALL_EVENTS.
                    Case BoEventTypes.et_ALL_EVENTS
                        RaiseEvent et_ALL_EVENTS(FormUID, pVal, BubbleEvent)
                    ' These two types are matched but raise nothing, and so does any type not
                    ' listed in this Select Case.
                    Case BoEventTypes.et_MATRIX_LINK_PRESSED
                    Case BoEventTypes.et_MATRIX_COLLAPSE_PRESSED
                End Select
            End If
        End Sub
#End Region
#Region "SBO Item Exceptions"
        ''' <summary>
        ''' Each member in this region redeclares an inherited Control or Button property as
        ''' read-only, hides it from the property grid and marks it obsolete. Setting one through a
        ''' ButtonAdapter reference fails to compile and reading one gives a warning, while access
        ''' through a base-class reference still reaches the inherited property.
        ''' </summary>
        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property AccessibleDescription() As String
            Get
                Return MyBase.AccessibleDescription
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property AccessibleName() As String
            Get
                Return MyBase.AccessibleName
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property AccessibleRole() As String
            Get
                Return MyBase.AccessibleRole
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property CausesValidation() As Boolean
            Get
                Return MyBase.CausesValidation
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property Tag() As Object
            Get
                Return MyBase.Tag
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property DataBindings() As System.Windows.Forms.ControlBindingsCollection
            Get
                Return MyBase.DataBindings
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property AutoSize() As Boolean
            Get
                Return MyBase.AutoSize
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property Margin() As System.Windows.Forms.Padding
            Get
                Return MyBase.Margin
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property MaximumSize() As System.Drawing.Size
            Get
                Return MyBase.MaximumSize
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property MinimumSize() As System.Drawing.Size
            Get
                Return MyBase.MinimumSize
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property Padding() As System.Windows.Forms.Padding
            Get
                Return MyBase.Padding
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property AllowDrop() As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property ContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property DoubleBuffered() As Boolean
            Get
                Return MyBase.DoubleBuffered
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property ImeMode() As System.Windows.Forms.ImeMode
            Get
                Return MyBase.ImeMode
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property BackgroundImage() As System.Drawing.Image
            Get
                Return MyBase.BackgroundImage
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property BackgroundImageLayout() As System.Windows.Forms.ImageLayout
            Get
                Return MyBase.BackgroundImageLayout
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property Cursor() As System.Windows.Forms.Cursor
            Get
                Return MyBase.Cursor
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property Font() As System.Drawing.Font
            Get
                Return MyBase.Font
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property RightToLeft() As System.Windows.Forms.RightToLeft
            Get
                Return MyBase.RightToLeft
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property UseWaitCursor() As Boolean
            Get
                Return MyBase.UseWaitCursor
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property TextAlign() As System.Windows.Forms.HorizontalAlignment
            Get
                Return MyBase.TextAlign
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Return MyBase.Anchor
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property Dock() As System.Windows.Forms.DockStyle
            Get
                Return MyBase.Dock
            End Get
        End Property

        ''' <summary>
        ''' Unlike its neighbours, TabIndex keeps a setter. It writes only the base control and
        ''' affects no SBO value.
        ''' </summary>
        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads Property TabIndex() As Integer
            Get
                Return MyBase.TabIndex
            End Get
            Set(ByVal value As Integer)
                MyBase.TabIndex = value
            End Set
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property TabStop() As Boolean
            Get
                Return MyBase.TabStop
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property ImageIndex() As Integer
            Get
                Return MyBase.ImageIndex
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property ImageAlign() As System.Drawing.ContentAlignment
            Get
                Return MyBase.ImageAlign
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property ImageKey() As String
            Get
                Return MyBase.ImageKey
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property ImageList() As System.Windows.Forms.ImageList
            Get
                Return MyBase.ImageList
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property AutoSizeMode() As System.Windows.Forms.AutoSizeMode
            Get
                Return MyBase.AutoSizeMode
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property FlatAppearance() As System.Windows.Forms.FlatButtonAppearance
            Get
                Return MyBase.FlatAppearance
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property TextImageRelation() As System.Windows.Forms.TextImageRelation
            Get
                Return MyBase.TextImageRelation
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property UseMnemonic() As Boolean
            Get
                Return MyBase.UseMnemonic
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property FlatStyle() As System.Windows.Forms.FlatStyle
            Get
                Return MyBase.FlatStyle
            End Get
        End Property

        ''' <summary>
        ''' Also keeps a setter that forwards only to the base Button, with no SBO counterpart.
        ''' </summary>
        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads Property UseVisualStyleBackColor() As Boolean
            Get
                Return MyBase.UseVisualStyleBackColor
            End Get
            Set(ByVal value As Boolean)
                MyBase.UseVisualStyleBackColor = value
            End Set
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property AutoEllipsis() As Boolean
            Get
                Return MyBase.AutoEllipsis
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property DialogResult() As System.Windows.Forms.DialogResult
            Get
                Return MyBase.DialogResult
            End Get
        End Property

        <System.ComponentModel.Browsable(False), System.ComponentModel.Localizable(False), Obsolete("Não compatível com SAPbo")> Public Overloads ReadOnly Property UseCompatibleTextRendering() As Boolean
            Get
                Return MyBase.UseCompatibleTextRendering
            End Get
        End Property

#End Region
#Region "SBO Item Properties Exceptions"
#End Region
#Region "Dispose"
        ''' <summary>
        ''' Checked by the event handler and by Dispose itself to stop work on a disposed adapter.
        ''' </summary>
        Private _Disposed As Boolean = False

        ''' <summary>
        ''' Overrides the base Dispose, so disposal through a Control or Component reference, or by
        ''' a container, also clears these fields and sets _Disposed. Repeat calls return early.
        ''' </summary>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' A repeated call returns here, so the base Dispose runs once per instance.
            If _Disposed Then Return
            If (disposing) Then
                ' Assigning Nothing to a WithEvents field removes its Handles subscription, so the
                ' application stops calling the item-event handler.
                _SBOApplicationWithEvents = Nothing
                _Item = Nothing
                _Button = Nothing
                _DesignerItem = Nothing
                _DesignerButton = Nothing
                _Form = Nothing
                _SBOApplication = Nothing
            End If
            ' Set even when disposing is False, so later Dispose calls and any stray handler call
            ' still see the instance as disposed.
            _Disposed = True
            ' The base Button disposal runs after the flag is set, on both the disposing and
            ' finalizer paths.
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Overloads hides the inherited parameterless Dispose for callers typed as ButtonAdapter.
        ''' Both that path and base-typed calls end in the overridden Dispose(Boolean).
        ''' </summary>
        Public Overloads Sub Dispose()
            Dispose(True)
            ' Tells the runtime not to run a finalizer for this instance, since disposal has
            ' already happened.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Namespace
