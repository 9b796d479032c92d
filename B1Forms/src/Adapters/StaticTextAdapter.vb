Imports System.ComponentModel
Imports SAPbouiCOM
Imports B1.Forms.Interfaces

Namespace Adapters

    ''' <summary>
    ''' Double-clicking the control in the designer creates a handler for et_CLICK.
    ''' </summary>
    <DefaultEvent("et_CLICK")> _
    Public Class StaticTextAdapter
        Inherits System.Windows.Forms.Label

#Region "Private Fields"

        ''' <summary>
        ''' Live item and its static text. Until a load method runs, these are the placeholders
        ''' created in the constructor, so Top, Left, Width, Height, UniqueID and Type read
        ''' placeholder values.
        ''' </summary>
        Private _Item As SAPbouiCOM.IItem
        ''' <summary>
        ''' Taken from _Item.Specific by both load methods, so after a load it belongs to the same
        ''' SBO item as _Item; SBOStaticText returns it directly.
        ''' </summary>
        Private _StaticText As SAPbouiCOM.IStaticText

        ''' <summary>
        ''' Before loading, these hold the designer values. After loading, they are the same objects
        ''' as _Item and _StaticText.
        ''' </summary>
        Private _DesignerItem As SAPbouiCOM.IItem
        ''' <summary>
        ''' Every designer-backed property (AffectsFormMode, BackColor, Caption, Text and the
        ''' others) reads and writes through these two fields, and the Size and Location setters
        ''' write here too, which is how designer values reach LoadProperties and LoadStaticText.
        ''' </summary>
        Private _DesignerStaticText As SAPbouiCOM.IStaticText
        ''' <summary>
        ''' Set only by the load methods and cleared by Dispose; SBOForm returns it, and the
        ''' ItemEvent handler compares each incoming FormUID with its UniqueID.
        ''' </summary>
        Private _Form As SAPbouiCOM.IForm

        ''' <summary>
        ''' Plain reference with no event wiring; SBOApplication returns it and SetWithEvents hands
        ''' it to the WithEvents field. Each load call fetches it again from
        ''' ApplicationAdapter.GetApplication.
        ''' </summary>
        Private _SBOApplication As SAPbouiCOM.Application
        ''' <summary>
        ''' The ItemEvent handler is attached only when this is assigned. That happens only in
        ''' SetWithEvents, when WithEvents is True.
        ''' </summary>
        Private WithEvents _SBOApplicationWithEvents As SAPbouiCOM.Application
        ''' <summary>
        ''' With the default False, a loaded control receives no item events, so none of the et_
        ''' events below are raised unless WithEvents was set True before a load method ran.
        ''' </summary>
        Private _WithEvents As Boolean = False

#End Region

#Region "Construtor"
        ''' <summary>
        ''' Because the placeholders exist from construction, designer code that assigns Caption,
        ''' Location or Size before any SBO form exists does not hit a Nothing reference.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Placeholders, so the designer can set SBO properties before any form exists.
            Me._Item = New SBOItem
            ' _Item and _DesignerItem are separate placeholder objects, so values written to the
            ' designer item do not show through Top, Left, Width or Height until a load method
            ' points both fields at the same live item.
            Me._StaticText = New SBOStaticText
            Me._DesignerItem = New SBOItem
            ' The static-text pair is split the same way: Caption edits land on
            ' _DesignerStaticText, while SBOStaticText still returns the separate _StaticText
            ' placeholder.
            Me._DesignerStaticText = New SBOStaticText
            ' Default label height of 14 pixels. The Height property below is shadowed and
            ' read-only, so this goes through the base class.
            MyBase.Height = 14
        End Sub
#End Region

#Region "Metodo de Inicializacao"
        ''' <summary>
        ''' Binds this control to an item named after Me.Name on the given form, creating the item
        ''' if it is missing. WithEvents must already be True here, because it is not read again
        ''' later.
        ''' </summary>
        Public Sub LoadControlSBO(SBOForm As SAPbouiCOM.IForm)
            ' Fetched again on every call, so loading the same control a second time picks up
            ' whatever application ApplicationAdapter returns at that moment.
            Me._SBOApplication = ApplicationAdapter.GetApplication
            Me._Form = SBOForm
            ' Called after _Form is set, so by the time the ItemEvent handler can run, SBOForm
            ' already returns this form. Reassigning a WithEvents field removes its handlers from
            ' the old object before adding them to the new one, so loading twice does not
            ' subscribe twice.
            SetWithEvents()

            ' If the form already has an item with this name, that item is bound as it is and the
            ' designer values are not copied onto it.
            Dim existingItem = ApplicationAdapter.GetItem(SBOForm, MyBase.Name)

            ' MyBase.Name and Me.Name return the same value here, because the shadowed Name
            ' property only forwards to the base; that one string is both the item UID and the key
            ' the event handler matches.
            If existingItem Is Nothing Then

                ' Because the item UID is the control's Name, renaming the control after this
                ' point leaves the SBO item unchanged but makes the handler's ItemUID comparison
                ' stop matching.
                Me._Item = Me._Form.Items.Add(Me.Name, BoFormItemTypes.it_STATIC)
                ' Specific returns Object; the assignment converts it to IStaticText at run time,
                ' which matches here because the item was just added as it_STATIC.
                Me._StaticText = Me._Item.Specific

                ' The copy must happen before the designer fields are pointed at the live item.
                ' Swapping the order would copy the item onto itself, and the designer values
                ' would be lost.
                LoadProperties(Me._DesignerItem, Me._Item)
                ' Only Caption is copied for the static text; every other designer value went
                ' across in LoadProperties just above.
                LoadStaticText(Me._DesignerStaticText, Me._StaticText)
                ' From here on, getters and setters of designer-backed properties act on the live
                ' item.
                Me._DesignerItem = Me._Item
                ' After this swap the designer placeholders are no longer referenced by this
                ' control; later reads of Caption, Enabled and the rest query the live SBO item.
                Me._DesignerStaticText = Me._StaticText

            Else

                ' CType converts whatever GetItem returned. A result that is not an IItem throws
                ' InvalidCastException here, after _SBOApplication, _Form and the event wiring
                ' have already been set.
                Me._Item = CType(existingItem, SAPbouiCOM.IItem)
                ' If the existing item is not a static text, converting Specific to IStaticText
                ' fails at run time, after _Item has already been replaced.
                Me._StaticText = Me._Item.Specific
                ' The placeholders are dropped here, so Top, Left, Width and Height now report the
                ' existing item's own geometry rather than any designer value.
                Me._DesignerItem = Me._Item
                Me._DesignerStaticText = Me._StaticText

            End If
            ' Registration happens in both branches, keyed by the form's UniqueID.
            ApplicationAdapter.RegisterToRecycle(Me, Me._Form.UniqueID)

        End Sub

        ''' <summary>
        ''' Same as LoadControlSBO, but the new item is shifted by InitLeft/InitTop and shown only
        ''' on CurrentPane. For example, designer Left 20 and InitLeft 150 give an item at Left 170.
        ''' </summary>
        Public Sub LoadControlSBOByPanel(SBOForm As SAPbouiCOM.IForm, CurrentPane As Integer, InitLeft As Integer, InitTop As Integer)
            Me._SBOApplication = ApplicationAdapter.GetApplication
            Me._Form = SBOForm
            SetWithEvents()

            Dim existingItem = ApplicationAdapter.GetItem(SBOForm, MyBase.Name)

            If existingItem Is Nothing Then

                ' The offset goes into the designer values before they are copied. An item that
                ' already exists on the form is not shifted.
                Me._DesignerItem.Top += InitTop
                ' The offset is added to the placeholder in place. With designer Top 10 and
                ' InitTop 40, Top becomes 50 before the copy; a negative offset moves the item up
                ' or left instead.
                Me._DesignerItem.Left += InitLeft
                Me._Item = Me._Form.Items.Add(Me.Name, BoFormItemTypes.it_STATIC)
                Me._StaticText = Me._Item.Specific
                ' FromPane and ToPane are copied from the designer here as well, and then
                ' overwritten on the next lines.
                LoadProperties(Me._DesignerItem, Me._Item)
                ' Set after LoadProperties, so CurrentPane overrides the designer panes.
                Me._Item.FromPane = CurrentPane
                ' Both bounds take the same pane number, so for example CurrentPane 2 replaces a
                ' designer pane range of 0 to 0 with 2 to 2, whatever range the designer had set.
                Me._Item.ToPane = CurrentPane
                LoadStaticText(Me._DesignerStaticText, Me._StaticText)
                Me._DesignerItem = Me._Item
                Me._DesignerStaticText = Me._StaticText

            Else

                Me._Item = CType(existingItem, SAPbouiCOM.IItem)
                Me._StaticText = Me._Item.Specific
                Me._DesignerItem = Me._Item
                Me._DesignerStaticText = Me._StaticText

            End If

            ApplicationAdapter.RegisterToRecycle(Me, Me._Form.UniqueID)

        End Sub

        ''' <summary>
        ''' Late-bound copy through Object, so any object exposing these members can be passed. A
        ''' missing member fails only at run time.
        ''' </summary>
        Public Sub LoadProperties(DesignerObj As Object, ConcreteObj As Object)

            ' Each assignment is late-bound and resolved by name at run time, in the order listed.
            ' A missing or failing member throws at its own line, and the members copied before it
            ' stay on the target, so a failure can leave the item partly configured.
            ConcreteObj.AffectsFormMode = DesignerObj.AffectsFormMode
            ConcreteObj.BackColor = DesignerObj.BackColor
            ConcreteObj.Description = DesignerObj.Description
            ConcreteObj.DisplayDesc = DesignerObj.DisplayDesc
            ConcreteObj.Enabled = DesignerObj.Enabled
            ConcreteObj.FontSize = DesignerObj.FontSize
            ConcreteObj.ForeColor = DesignerObj.ForeColor
            ' Height and Width come from the designer item, which this class updates only through
            ' its own Size setter; the 14-pixel height set in the constructor goes to the base
            ' Label, not to the placeholder.
            ConcreteObj.Height = DesignerObj.Height
            ' When called from LoadControlSBOByPanel, Left and Top here already include InitLeft
            ' and InitTop.
            ConcreteObj.Left = DesignerObj.Left
            ConcreteObj.RightJustified = DesignerObj.RightJustified
            ConcreteObj.TextStyle = DesignerObj.TextStyle
            ConcreteObj.Top = DesignerObj.Top
            ' The pane range copied here is replaced right afterwards by LoadControlSBOByPanel, so
            ' it takes effect only for LoadControlSBO.
            ConcreteObj.FromPane = DesignerObj.FromPane
            ConcreteObj.ToPane = DesignerObj.ToPane
            ConcreteObj.Visible = DesignerObj.Visible
            ConcreteObj.Width = DesignerObj.Width
            ' An empty designer LinkTo leaves the new item's LinkTo at its default rather than
            ' assigning an empty string.
            If (Not String.IsNullOrEmpty(DesignerObj.LinkTo)) Then
                ConcreteObj.LinkTo = DesignerObj.LinkTo
            End If

        End Sub

        ''' <summary>
        ''' Early-bound, unlike LoadProperties: both arguments are typed IStaticText, so a wrong
        ''' object is rejected by the compiler or by the conversion at the call site rather than
        ''' inside this method.
        ''' </summary>
        Public Sub LoadStaticText(DesignerObj As SAPbouiCOM.IStaticText, ConcreteObj As SAPbouiCOM.IStaticText)

            ' Runs after LoadProperties in both load methods, so the caption is the last designer
            ' value written to a new item.
            ConcreteObj.Caption = DesignerObj.Caption

        End Sub

#Region "Shared Code"

        ''' <summary>
        ''' WithEvents is read at the moment this runs, so changing the property after a load has no
        ''' effect until the next load call.
        ''' </summary>
        Private Sub SetWithEvents()
            ' Assigning the WithEvents field attaches the Handles clause of
            ' _SBOApplicationWithEvents_ItemEvent.
            If Me.WithEvents Then
                ' When WithEvents is False nothing is assigned, so a handler attached by an
                ' earlier load stays attached; only Dispose clears this field.
                Me._SBOApplicationWithEvents = Me._SBOApplication
            End If
        End Sub

#End Region

#End Region

#Region "Propriedades de ISBOItem"

        ''' <summary>
        ''' The setter only stores the flag; the event wiring happens later, in SetWithEvents during
        ''' a load.
        ''' </summary>
        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property [WithEvents]() As Boolean
            Get
                Return Me._WithEvents
            End Get
            Set(ByVal value As Boolean)
                Me._WithEvents = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing until a load method runs, and Nothing again after Dispose.
        ''' </summary>
        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property SBOApplication() As SAPbouiCOM.Application
            Get
                Return Me._SBOApplication
            End Get
        End Property

        ''' <summary>
        ''' Returns the form passed to the most recent load call, or Nothing before loading and
        ''' after Dispose.
        ''' </summary>
        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property SBOForm() As SAPbouiCOM.IForm
            Get
                Return Me._Form
            End Get
        End Property

        ''' <summary>
        ''' Returns the placeholder before loading, the live item afterwards, and Nothing after
        ''' Dispose.
        ''' </summary>
        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property SBOItem() As SAPbouiCOM.IItem
            Get
                Return Me._Item
            End Get
        End Property

        ''' <summary>
        ''' Adds the SBO Item category and description; get and set forward to the base, so both
        ''' paths hold a single value that is used as the item UID.
        ''' </summary>
        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Shadows Property Name() As String
            Get
                Return MyBase.Name
            End Get
            Set(ByVal value As String)
                MyBase.Name = value

            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property UniqueID() As String
            Get
                ' Reads _Item, not the designer item, so before loading it returns the
                ' placeholder's UniqueID rather than Name.
                Return Me._Item.UniqueID
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property AffectsFormMode() As Boolean
            Get
                ' Pattern shared by the designer-backed properties below: before loading, get and
                ' set act on the placeholder, which LoadProperties copies once; after loading they
                ' act directly on the live SBO item.
                Return Me._DesignerItem.AffectsFormMode
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.AffectsFormMode = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property BackColor() As Integer
            Get
                ' Colors are plain Integer values copied unchanged; nothing converts between them
                ' and the Label's own BackColor, which this property hides.
                Return Me._DesignerItem.BackColor
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.BackColor = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property Description() As String
            Get
                Return Me._DesignerItem.Description
            End Get
            Set(ByVal value As String)
                Me._DesignerItem.Description = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property DisplayDesc() As Boolean
            Get
                Return Me._DesignerItem.DisplayDesc
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.DisplayDesc = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property Enabled() As Boolean
            Get
                ' Setting this False after loading silences every et_ event of this control,
                ' because the handler reads this same value on each incoming event.
                Return Me._DesignerItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.Enabled = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property FontSize() As Integer
            Get
                Return Me._DesignerItem.FontSize
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.FontSize = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property ForeColor() As Integer
            Get
                Return Me._DesignerItem.ForeColor
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.ForeColor = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property FromPane() As Integer
            Get
                ' FromPane and ToPane set here are replaced by CurrentPane when
                ' LoadControlSBOByPanel creates the item.
                Return Me._DesignerItem.FromPane
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.FromPane = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Shadows ReadOnly Property Height() As Integer
            Get
                ' Read from _Item, not from the designer item. Before loading, a designer Size of
                ' 100 by 20 writes Height 20 to the designer placeholder, while this getter still
                ' returns the _Item placeholder's height; after loading, both fields refer to the
                ' same item.
                Return Me._Item.Height
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Left() As Integer
            Get
                ' Left, Top and Width follow the same rule as Height: they read _Item and are
                ' read-only, so placement changes only through Location and Size.
                Return Me._Item.Left
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property LinkTo() As String
            Get
                ' An empty value is not pushed to a newly created item, because LoadProperties
                ' skips an empty LinkTo; after loading, a value set here goes straight to the live
                ' item.
                Return Me._DesignerItem.LinkTo
            End Get
            Set(ByVal value As String)
                Me._DesignerItem.LinkTo = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property RightJustified() As Boolean
            Get
                Return Me._DesignerItem.RightJustified
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.RightJustified = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Specific() As Object
            Get
                ' Reads _Item.Specific on every call, so it comes from the placeholder before
                ' loading and from the live item afterwards.
                Return Me._Item.Specific
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property TextStyle() As BoTextStyle
            Get
                ' The stored value is converted with CType, so a number that matches no named
                ' BoTextStyle member still converts and comes back as an unnamed enum value.
                Return CType(Me._DesignerItem.TextStyle, BoTextStyle)
            End Get
            Set(ByVal value As BoTextStyle)
                Me._DesignerItem.TextStyle = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Top() As Integer
            Get
                Return Me._Item.Top
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property ToPane() As Integer
            Get
                Return Me._DesignerItem.ToPane
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.ToPane = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Type() As BoFormItemTypes
            Get
                ' For an item created by a load method this is it_STATIC; for an existing item
                ' bound by name it reports that item's own type.
                Return Me._Item.Type
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Property Visible() As Boolean
            Get
                Return Me._DesignerItem.Visible
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.Visible = value
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Shadows ReadOnly Property Width() As Integer
            Get
                Return Me._Item.Width
            End Get
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property Size As System.Drawing.Size
            Get
                Return MyBase.Size
            End Get
            Set(ByVal value As System.Drawing.Size)
                ' The base Label is resized first, then the designer item; before loading this
                ' feeds LoadProperties, and after loading it resizes the live item. For example,
                ' Size 80 by 14 gives Width 80 and Height 14 on the SBO item.
                MyBase.Size = value
                Me._DesignerItem.Height = value.Height
                Me._DesignerItem.Width = value.Width
            End Set
        End Property

        <Category("SBO Item"), Description("Propriedade do SBO Item")> _
        Public Overloads Property Location As System.Drawing.Point
            Get
                Return MyBase.Location
            End Get
            Set(ByVal value As System.Drawing.Point)
                ' X maps to Left and Y to Top. When LoadControlSBOByPanel later adds InitLeft and
                ' InitTop, it adds them to these values, not to the base Label location.
                MyBase.Location = value
                Me._DesignerItem.Left = value.X
                Me._DesignerItem.Top = value.Y

            End Set
        End Property

#End Region

#Region "Properiedades do SBO StaticText"

        <Category("SBO StaticText"), Description("Propriedade do SBO StaticText")> _
        Public ReadOnly Property SBOStaticText() As SAPbouiCOM.IStaticText
            Get
                ' Before loading, this is the placeholder that Caption edits do not reach; after
                ' loading, it is the live static text.
                Return Me._StaticText
            End Get
        End Property

        <Category("SBO StaticText"), Description("Propriedade do SBO StaticText")> _
        Public Property Caption() As String
            Get
                ' Returns the SBO caption, not MyBase.Text, so Caption and the Label text agree
                ' only while both are changed through Caption or Text.
                Return Me._DesignerStaticText.Caption
            End Get
            Set(ByVal value As String)
                ' The SBO caption is written before the Label text, so if the SBO assignment
                ' throws, the Label keeps its old text.
                Me._DesignerStaticText.Caption = value
                MyBase.Text = value
            End Set
        End Property

        <Category("SBO StaticText"), Description("Propriedade do SBO StaticText")> _
        Public Overloads Property Text() As String
            Get
                ' Text and Caption share the same state: both read the designer static text, and
                ' both write it and MyBase.Text, so setting either one changes what the other
                ' returns.
                Return Me._DesignerStaticText.Caption
            End Get
            Set(ByVal value As String)
                Me._DesignerStaticText.Caption = value
                MyBase.Text = value
            End Set
        End Property

        <Category("SBO StaticText"), Description("Propriedade do SBO StaticText")> _
        Public Overloads Property AutoSize As Boolean
            Get
                ' AutoSize affects only the Label. An automatic resize by the base does not go
                ' through this class's Size setter, so it does not change the SBO item's Width or
                ' Height.
                Return MyBase.AutoSize
            End Get
            Set(ByVal value As Boolean)
                MyBase.AutoSize = value
            End Set
        End Property

#End Region

#Region "Eventos"

        ''' <summary>
        ''' Default event of the class; each event here uses the ApplicationAdapter.SBOItemEvent
        ''' delegate and is raised with the arguments the handler received from the SBO application.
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

        <Category("SAPbo_Event"), Description("SAPbo_Event")> _
        Public Event et_ALL_EVENTS As ApplicationAdapter.SBOItemEvent

        ''' <summary>
        ''' Forwards SBO item events for this control only. The form UID and the item UID (Me.Name)
        ''' must both match.
        ''' </summary>
        Private Overloads Sub _SBOApplicationWithEvents_ItemEvent(FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplicationWithEvents.ItemEvent
            ' This check must come first. After Dispose, SBOForm is Nothing, and the comparison
            ' below would throw.
            If _Disposed Then Return
            ' Events for other forms or other items pass through without action, so every control
            ' sees each item event but acts only on its own. The handler is attached only inside a
            ' load call after _Form is set, so a control that was never loaded does not get this
            ' far.
            If FormUID = Me.SBOForm.UniqueID AndAlso pVal.ItemUID = Me.Name Then
                ' Disabled items raise no events. A Nothing designer item is skipped as well.
                If (Me._DesignerItem Is Nothing OrElse Not Me._DesignerItem.Enabled) Then
                    Return
                End If

                ' Each incoming event raises at most one of this control's events; types with no
                ' Case fall through the Select and do nothing.
                Select Case pVal.EventType

                    Case SAPbouiCOM.BoEventTypes.et_CLICK
                        RaiseEvent et_CLICK(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_COMBO_SELECT
                        RaiseEvent et_COMBO_SELECT(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_DOUBLE_CLICK
                        RaiseEvent et_DOUBLE_CLICK(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_GOT_FOCUS
                        RaiseEvent et_GOT_FOCUS(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_ITEM_PRESSED
                        RaiseEvent et_ITEM_PRESSED(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_KEY_DOWN
                        RaiseEvent et_KEY_DOWN(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_LOST_FOCUS
                        RaiseEvent et_LOST_FOCUS(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_RIGHT_CLICK
                        RaiseEvent et_RIGHT_CLICK(FormUID, pVal, BubbleEvent)

                    Case SAPbouiCOM.BoEventTypes.et_VALIDATE
                        RaiseEvent et_VALIDATE(FormUID, pVal, BubbleEvent)
                    ' Raised only when the incoming event type is et_ALL_EVENTS itself. Other
                    ' types raise just their own event.
                    Case SAPbouiCOM.BoEventTypes.et_ALL_EVENTS
                        RaiseEvent et_ALL_EVENTS(FormUID, pVal, BubbleEvent)
                    ' Matrix event types are received but not forwarded.
                    Case SAPbouiCOM.BoEventTypes.et_MATRIX_LINK_PRESSED
                    ' Empty Case bodies: these two types leave the Select just as an unlisted type
                    ' would.
                    Case SAPbouiCOM.BoEventTypes.et_MATRIX_COLLAPSE_PRESSED

                End Select

            End If
        End Sub

#End Region

#Region "Obsolete"

        ''' <summary>
        ''' Label members that do not apply to an SBO item are hidden from the property grid and
        ''' shadowed as read-only, so the designer cannot set them.
        ''' </summary>
        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AccessibleDescription As String
            Get
                ' Shadowing applies only to code that uses a StaticTextAdapter reference; through
                ' a Label or Control reference, the base setters of these members are still
                ' available.
                Return MyBase.AccessibleDescription
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AccessibleName As String
            Get
                Return MyBase.AccessibleName
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AccessibleRole As String
            Get
                ' CStr on the AccessibleRole enum produces the numeric value as text, not the
                ' member name, so this property's type differs from the base property's.
                Return CStr(MyBase.AccessibleRole)
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property CausesValidation As Boolean
            Get
                Return MyBase.CausesValidation
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Tag As Object
            Get
                Return MyBase.Tag
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property DataBindings As System.Windows.Forms.ControlBindingsCollection
            Get
                Return MyBase.DataBindings
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Margin As System.Windows.Forms.Padding
            Get
                Return MyBase.Margin
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property MaximumSize As System.Drawing.Size
            Get
                Return MyBase.MaximumSize
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property MinimumSize As System.Drawing.Size
            Get
                Return MyBase.MinimumSize
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Padding As System.Windows.Forms.Padding
            Get
                Return MyBase.Padding
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property DoubleBuffered As Boolean
            Get
                Return MyBase.DoubleBuffered
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImeMode As System.Windows.Forms.ImeMode
            Get
                Return MyBase.ImeMode
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property BackgroundImage As Image
            Get
                Return MyBase.BackgroundImage
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property BackgroundImageLayout As System.Windows.Forms.ImageLayout
            Get
                Return MyBase.BackgroundImageLayout
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Cursor As System.Windows.Forms.Cursor
            Get
                Return MyBase.Cursor
            End Get
        End Property

        ''' <summary>
        ''' Font is read-only here; the SBO item gets its text size from FontSize, which
        ''' LoadProperties copies, not from this Label font.
        ''' </summary>
        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Font As System.Drawing.Font
            Get
                Return MyBase.Font
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property RightToLeft As System.Windows.Forms.RightToLeft
            Get
                Return MyBase.RightToLeft
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property UseWaitCursor As Boolean
            Get
                Return MyBase.UseWaitCursor
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property BorderStyle As System.Windows.Forms.BorderStyle
            Get
                Return MyBase.BorderStyle
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property TextAlign As System.Drawing.ContentAlignment
            Get
                Return MyBase.TextAlign
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Anchor As System.Windows.Forms.AnchorStyles
            Get
                Return MyBase.Anchor
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property Dock As System.Windows.Forms.DockStyle
            Get
                Return MyBase.Dock
            End Get
        End Property

        ''' <summary>
        ''' TabIndex and Image stay writable, unlike the other members in this region.
        ''' </summary>
        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads Property TabIndex As Integer
            Get
                Return MyBase.TabIndex
            End Get
            Set(ByVal value As Integer)
                MyBase.TabIndex = value
            End Set
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property TabStop As Boolean
            Get
                Return MyBase.TabStop
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property FlatStyle As System.Windows.Forms.FlatStyle
            Get
                Return MyBase.FlatStyle
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads Property Image As System.Drawing.Image
            Get
                Return MyBase.Image
            End Get
            Set(ByVal value As System.Drawing.Image)
                MyBase.Image = value
            End Set
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImageIndex As Integer
            Get
                Return MyBase.ImageIndex
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImageAlign As System.Drawing.ContentAlignment
            Get
                Return MyBase.ImageAlign
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImageKey As String
            Get
                Return MyBase.ImageKey
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property ImageList As System.Windows.Forms.ImageList
            Get
                Return MyBase.ImageList
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property UseMnemonic As Boolean
            Get
                Return MyBase.UseMnemonic
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property AutoEllipsis As Boolean
            Get
                Return MyBase.AutoEllipsis
            End Get
        End Property

        <Browsable(False), Localizable(False), Obsolete("Não compatível com SAPbo")> _
        Public Overloads ReadOnly Property UseCompatibleTextRendering As Boolean
            Get
                Return MyBase.UseCompatibleTextRendering
            End Get
        End Property

#End Region

#Region " Disposers "

        ''' <summary>
        ''' Read by the ItemEvent handler as well as by Dispose. It is only ever set to True, so
        ''' once the control is disposed it stays inert even if an event is still delivered.
        ''' </summary>
        Private _Disposed As Boolean = False


        ''' <summary>
        ''' Repeated calls are no-ops because of _Disposed. The SBO item stays on the form; only
        ''' this control's references are released.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            ' A second call returns here before touching any field or calling the base Dispose
            ' again.
            If (Me._Disposed) Then Return
            ' On the finalizer path (disposing False) the references are left as they are, but the
            ' flag is still set below. Inside this branch, clearing the WithEvents field first
            ' detaches the ItemEvent handler before the other references are released.
            If (disposing) Then
                ' Coloque seu codigo de dispose aqui
                Me._SBOApplicationWithEvents = Nothing
                ' From here on, SBOItem and SBOStaticText return Nothing, and properties that read
                ' through these fields, such as UniqueID or Caption, throw if used.
                Me._Item = Nothing
                Me._StaticText = Nothing

                Me._DesignerItem = Nothing
                Me._DesignerStaticText = Nothing
                Me._Form = Nothing
                Me._SBOApplication = Nothing

            End If
            ' Set before calling the base class, so the event handler's guard is already in place.
            Me._Disposed = True
            ' The base Label then does its own cleanup with the same disposing flag.
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>
        ''' Overloads hides the parameterless Dispose inherited from Component for calls made
        ''' through a StaticTextAdapter reference; both routes end in Dispose(True).
        ''' </summary>
        Public Overloads Sub Dispose()
            Me.Dispose(True)
            ' Finalization is skipped because Dispose(True) has already run the full cleanup that
            ' the finalizer path would otherwise reach.
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
