' Lets a combo box be laid out in the Windows Forms designer as a TextBox and then created as a
' real combo box item on an SAP Business One form at run time. Designer-facing properties write
' into _DesignerItem and _DesignerComboBox. LoadControlSBO or LoadControlSBOByPanel then adds the
' item to the form and copies those values across with LoadProperties and LoadComboBox, which also
' binds a user data source. After that, the load methods point the designer fields at the live
' item, so later property writes go straight to the form. When WithEvents is on before loading,
' application item events are filtered down to this form and item name and raised again as the
' et_* events, and a small search picture can be shown beside the combo while it has focus.
' Loading has to come before any member that reads SBOForm, UniqueID or the live geometry, and
' Dispose drops the SBO object references and marks the adapter disposed so the event handler
' stops reacting.
Imports B1.Forms.Interfaces
Imports B1.Forms.Helpers
Imports System.Drawing

Namespace Adapters
    '''
    ''' Classe adaptadora de um componente da coleção de componentes do framework.
    ''' Esta classe personaliza um item do SBO a partir do nome do item estendendo uma TextBox do .Net
    ''' 
    <System.ComponentModel.DefaultEvent("et_COMBO_SELECT")> _
    Public Class ComboBoxAdapter
        Inherits System.Windows.Forms.TextBox

        '''
        ''' Item do SBO
        ''' 
        Private _Item As SAPbouiCOM.IItem
        '''
        ''' Combo de SBO 
        ''' 
        Private _ComboBox As SAPbouiCOM.IComboBox
        '''
        ''' Item do SBO usado para representar as propriedades do item no editor de GUI
        ''' 
        Private _DesignerItem As SAPbouiCOM.IItem
        '''
        ''' Combo de SBO usado para representar as propriedades ComboBox no editor de GUI
        ''' 
        Private _DesignerComboBox As SAPbouiCOM.IComboBox
        '''
        ''' Formulário ao qual o item será carregado
        ''' 
        Private _Form As SAPbouiCOM.IForm
        '''
        ''' Acesso ao Objeto Application deste Add-on
        ''' 
        Private _SBOApplication As SAPbouiCOM.Application
        ''' <summary>
        ''' Holds the same Application object as _SBOApplication, but only when WithEvents was True
        ''' at load time; assigning it connects the ItemEvent handler further down, and clearing it
        ''' in Dispose disconnects it.
        ''' </summary>
        Private WithEvents _SBOApplicationWithEvents As SAPbouiCOM.Application
        '''
        ''' Habilita ou não os eventos do componente.
        ''' 
        Private _WithEvents As Boolean = False
        '''
        ''' Habilita ou não o SearchItem quando o ComboBox possuir foco
        ''' 
        Private _ShowSearchIconOnGotFocus As Boolean
        '''
        ''' Identificação única do Objeto DataSource. 
        ''' Se não fornecido, será criado um DataSource baseado no nome do componente.
        ''' 
        Private _DataSourceUID As String
        '''
        ''' Identificação da tabela.
        ''' 
        Private _DataSourceTableName As String = String.Empty
        '''
        ''' Tipo do componente. Para campos de texto pode ser: db_Alpha, db_Memo ou db_Date.
        ''' 
        Private _TypeDataSource As SAPbouiCOM.BoDataType
        '''
        ''' Tamanho do campo de texto
        ''' 
        Private _LenDataSource As Integer
        '''
        ''' Inicializa a instância fazendo com que a classe herde as propriedades 
        ''' do seu adaptador de SBO.
        ''' 
        Public Sub New()
            ' Before loading, these four fields hold local SBOItem and SBOComboBox objects that
            ' collect what the designer and the property setters write, so values such as Left or
            ' TabOrder exist before any SBO form does.
            Me._Item = New B1.Forms.Interfaces.SBOItem
            Me._ComboBox = New B1.Forms.Interfaces.SBOComboBox
            Me._DesignerItem = New B1.Forms.Interfaces.SBOItem
            Me._DesignerComboBox = New B1.Forms.Interfaces.SBOComboBox
            ' A single-line TextBox sizes its height from its font, so Multiline is set first to
            ' let the 14-pixel height below take effect.
            Me.Multiline = True
            ' MyBase is used for Height and BackColor because this class shadows both with
            ' SBO-backed versions; the yellow fill colours the TextBox itself, not the SBO item.
            MyBase.Height = 14
            Me.BorderStyle = BorderStyle.None
            MyBase.BackColor = System.Drawing.Color.FromArgb(255, 255, 128)
        End Sub

#Region "LoadControl"

        '''
        ''' Método que carrega e renderiza o item na coleção de componentes
        ''' 
        Public Sub LoadControlSBO(ByVal SBOForm As SAPbouiCOM.IForm)
            ' The application and form are stored first because SetWithEvents and LoadComboBox
            ' read them. An item already carrying this control's Name is reused as it is, without
            ' copying designer values onto it; otherwise a new combo box item is added and
            ' receives them. In both cases the designer fields end up pointing at the live item,
            ' so later property sets change the form directly.
            Me._SBOApplication = ApplicationAdapter.GetApplication()
            Me._Form = SBOForm

            ' Must run after _SBOApplication is set, since it copies that reference into the
            ' WithEvents field; setting WithEvents after loading has no effect until the next
            ' load.
            Me.SetWithEvents()

            ' The item UID is the control's Name, so Name has to be unique on the form and set
            ' before loading.
            Dim existingItem As Object = ApplicationAdapter.GetItem(SBOForm, Me.Name)

            If existingItem Is Nothing Then

                _Item = _Form.Items.Add(Me.Name, SAPbouiCOM.BoFormItemTypes.it_COMBO_BOX)
                _ComboBox = _Item.Specific
                ' LoadProperties has to follow Items.Add because it writes onto the new item, and
                ' LoadComboBox needs _Form already set to add its data source.
                Me.LoadProperties(_DesignerItem, _Item)
                Me.LoadComboBox(_DesignerComboBox, _ComboBox)
                ' From here on the designer-facing getters and setters act on the live item rather
                ' than on the objects made in the constructor.
                Me._DesignerItem = _Item
                Me._DesignerComboBox = _ComboBox
            Else
                ' For a reused item, no designer values are copied and no data source binding is
                ' made.
                _Item = DirectCast(existingItem, SAPbouiCOM.IItem)
                _ComboBox = _Item.Specific
                Me._DesignerItem = _Item
                Me._DesignerComboBox = _ComboBox
            End If

            ' Registration happens in both branches, keyed by the form's UniqueID.
            ApplicationAdapter.RegisterToRecycle(Me, _Form.UniqueID)
        End Sub
      
        '''
        ''' Método que carrega e renderiza o item na coleção de componentes para distintas abas do formulário
        ''' 
        Public Sub LoadControlSBOByPanel(ByVal SBOForm As SAPbouiCOM.IForm, ByVal CurrentPane As Integer, ByVal InitLeft As Integer, ByVal InitTop As Integer)
            ' Follows the same flow as LoadControlSBO, for a form with several panes: the designer
            ' position is shifted by InitLeft and InitTop before the item is created, and the new
            ' item is pinned to CurrentPane.
            Me._SBOApplication = ApplicationAdapter.GetApplication()
            Me._Form = SBOForm

            Me.SetWithEvents()

            Dim existingItem As Object = ApplicationAdapter.GetItem(SBOForm, Me.Name)

            If existingItem Is Nothing Then
                ' The offset is added to the designer values themselves, so a combo placed at Left
                ' 20 with InitLeft 10 ends at Left 30 and Top 35 with InitTop 5 ends at Top 40.
                Me._DesignerItem.Top = Me._DesignerItem.Top + InitTop
                Me._DesignerItem.Left = Me._DesignerItem.Left + InitLeft

                _Item = _Form.Items.Add(Me.Name, SAPbouiCOM.BoFormItemTypes.it_COMBO_BOX)
                _ComboBox = _Item.Specific
                LoadProperties(_DesignerItem, _Item)
                ' Set after LoadProperties because that call copies FromPane and ToPane from the
                ' designer item and would otherwise overwrite CurrentPane.
                _Item.FromPane = CurrentPane
                _Item.ToPane = CurrentPane

                Me.LoadComboBox(_DesignerComboBox, _ComboBox)

                Me._DesignerItem = _Item
                Me._DesignerComboBox = _ComboBox
            Else
                ' As in LoadControlSBO, a reused item keeps its own position and panes, and no
                ' InitLeft, InitTop or CurrentPane is applied to it.
                _Item = DirectCast(existingItem, SAPbouiCOM.IItem)
                _ComboBox = _Item.Specific
                Me._DesignerItem = _Item
                Me._DesignerComboBox = _ComboBox
            End If

            ApplicationAdapter.RegisterToRecycle(Me, _Form.UniqueID)
        End Sub


        '''
        ''' Carrega as propriedade em um item do SBO usando como base outro item.
        ''' 
        ''' Item referência.
        ''' Item que será carregado.
        ''' 
        Public Sub LoadProperties(ByVal DesignerObj As SAPbouiCOM.IItem, ByVal ConcreteObj As SAPbouiCOM.IItem)
            ' Only the properties listed here are copied, and LinkTo is copied only when it is not
            ' empty.
            ConcreteObj.AffectsFormMode = DesignerObj.AffectsFormMode
            ' Callers pass _DesignerItem as the source and the freshly added item as the target;
            ' the values come from the property setters and from Size and Location, which mirror
            ' the design-surface layout.
            ConcreteObj.BackColor = DesignerObj.BackColor
            ConcreteObj.Description = DesignerObj.Description
            ConcreteObj.DisplayDesc = DesignerObj.DisplayDesc
            ConcreteObj.Enabled = DesignerObj.Enabled
            ConcreteObj.FontSize = DesignerObj.FontSize
            ConcreteObj.ForeColor = DesignerObj.ForeColor
            ' Height, Left, Top and Width reach the designer item through the Size and Location
            ' setters; for example Size (80, 14) gives Width 80 and Height 14 here.
            ConcreteObj.Height = DesignerObj.Height
            ConcreteObj.Left = DesignerObj.Left
            ConcreteObj.RightJustified = DesignerObj.RightJustified
            ConcreteObj.TextStyle = DesignerObj.TextStyle
            ConcreteObj.Top = DesignerObj.Top
            ' FromPane and ToPane are copied too, which is why LoadControlSBOByPanel sets
            ' CurrentPane on the item after this call.
            ConcreteObj.FromPane = DesignerObj.FromPane
            ConcreteObj.ToPane = DesignerObj.ToPane
            ConcreteObj.Visible = DesignerObj.Visible
            ConcreteObj.Width = DesignerObj.Width
            If Not String.IsNullOrEmpty(DesignerObj.LinkTo) Then ConcreteObj.LinkTo = DesignerObj.LinkTo
        End Sub

        '''
        ''' Carrega as propriedades de um ComboBox do SBO, usando como base outro item de
        ''' ComboBox.
        ''' 
        ''' ComboBox referência
        ''' ComboBox que será carregado.
        ''' 
        Public Sub LoadComboBox(ByVal DesignerObj As SAPbouiCOM.IComboBox, ByVal ConcreteObj As SAPbouiCOM.IComboBox)
            ' Decides which data source the combo binds to. With DataSourceUID set, nothing is
            ' created and binding relies on a data source of that UID being on the form; otherwise
            ' a user data source named after the control is added first.
            Dim uid As String = Me.DataSourceUID
            If String.IsNullOrEmpty(uid) Then
                ' Mid keeps the first 10 characters: Name cbCustomerGroup gives DScbCustomerGroup,
                ' cut to DScbCustom, so two controls whose names share their first 8 characters
                ' produce the same UID.
                uid = Mid(String.Format("DS{0}", Me.Name), 1, 10)
                ' A length of zero or less, including the unset default of 0, falls back to 254
                ' characters.
                If LenDataSource > 0 Then
                    Me.SBOForm.DataSources.UserDataSources.Add(uid, TypeDataSource, LenDataSource)
                Else
                    Me.SBOForm.DataSources.UserDataSources.Add(uid, TypeDataSource, 254)
                End If
            End If
            ' DataSourceTableName is an empty string unless set, and the alias is either the
            ' supplied DataSourceUID or the generated one.
            ConcreteObj.DataBind.SetBound(True, Me.DataSourceTableName, uid)
            ' TabOrder is the one designer ComboBox value copied here; values set through Active
            ' or ValidValues before loading remain on the constructor's SBOComboBox object.
            ConcreteObj.TabOrder = DesignerObj.TabOrder
        End Sub

        '''
        ''' Configura o Listener de eventos do Item
        ''' 
        Private Sub SetWithEvents()
            ' Assigning the WithEvents field attaches the ItemEvent handler; when WithEvents is
            ' False the field stays Nothing and no item events reach this control.
            If Me.WithEvents Then Me._SBOApplicationWithEvents = Me._SBOApplication
        End Sub

#End Region

#Region "SBOItem"

        ''' <summary>
        ''' Read by SetWithEvents during loading, so it has to be set before LoadControlSBO or
        ''' LoadControlSBOByPanel is called.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
            Public Property [WithEvents]() As Boolean
            Get
                Return _WithEvents
            End Get
            Set(ByVal value As Boolean)
                _WithEvents = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing until one of the load methods has run.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
            Public ReadOnly Property SBOApplication() As SAPbouiCOM.Application
            Get
                Return Me._SBOApplication
            End Get
        End Property

        ''' <summary>
        ''' Nothing until loaded; LoadComboBox and the event handler read it, so both depend on a
        ''' prior load.
        ''' </summary>
        <System.ComponentModel.Category("SBO Item"), _
           System.ComponentModel.Description("Propriedade do SBO Item")> _
           Public ReadOnly Property SBOForm() As SAPbouiCOM.IForm
            Get
                Return Me._Form
            End Get
        End Property

        ''' <summary>
        ''' Propriedade que retorna o SAPbouiCOM.IItem. 
        ''' </summary>
        ''' <returns>Retorna o SAPbouiCOM.IItem do SBOAdapter</returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property SBOItem() As SAPbouiCOM.IItem
            Get
                ' Before loading this returns the SBOItem object made in the constructor,
                ' afterwards the form item that was added or reused.
                Return Me._Item
            End Get
        End Property

        ''' <summary>
        ''' Nome do item no SAPbouiCOM.Application
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Shadows Property Name() As String
            Get
                ' Shadowed to appear in the SBO Item category, but it still stores into the base
                ' control's Name, which serves as the SBO item UID, as the filter for incoming
                ' item events and as the base of the generated data source UID.
                Return MyBase.Name
            End Get
            Set(ByVal value As String)
                MyBase.Name = value
            End Set
        End Property

        ''' <summary>
        ''' ID Único do SAPbouiCOM.Item 
        ''' </summary>
        ''' <returns>ID unico do item no SBO</returns>
        ''' <remarks>propriedade do SAPbouiCOM.IItem</remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property UniqueID() As String
            Get
                ' Read from _Item, so before loading it comes from the constructor's object;
                ' SetSearchIconVisible derives the search icon UID from it.
                Return Me._Item.UniqueID
            End Get
        End Property

        ''' <summary>
        ''' Permite efetuar alterações na UserDataSource quando o form está abilitado a ser 
        ''' alterado.
        ''' </summary>
        ''' <remarks>propriedade do SAPbouiCOM.IItem</remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property AffectsFormMode() As Boolean
            Get
                ' Reads and writes _DesignerItem: before loading that stores the value for
                ' LoadProperties to copy, and after loading it changes the live item, since the
                ' load methods point _DesignerItem at it. The settable SBO Item properties below
                ' follow the same pattern.
                Return Me._DesignerItem.AffectsFormMode
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.AffectsFormMode = value
            End Set
        End Property

        ''' <summary>
        ''' Cor de background do item
        ''' </summary>
        ''' <remarks>propriedade do SAPbouiCOM.IItem</remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Shadows Property BackColor() As Integer
            Get
                ' Shadows the TextBox BackColor with the SBO integer colour, which is why the
                ' constructor sets the TextBox colour through MyBase.
                Return Me._DesignerItem.BackColor
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SBO Item
        ''' </summary>
        ''' <remarks>propriedade do SAPbouiCOM.IItem</remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Overloads Property Description() As String
            Get
                ' Stored on _DesignerItem and copied to the new item by LoadProperties.
                Return Me._DesignerItem.Description
            End Get
            Set(ByVal value As String)
                Me._DesignerItem.Description = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property DisplayDesc() As Boolean
            Get
                ' Copied by LoadProperties; after loading the setter writes straight to the live
                ' item.
                Return Me._DesignerItem.DisplayDesc
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.DisplayDesc = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Overloads Property Enabled() As Boolean
            Get
                ' Besides being copied to the item, this value gates the event handler: while it
                ' is False the handler returns before raising any of the combo's own events.
                Return Me._DesignerItem.Enabled
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.Enabled = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property FontSize() As Integer
            Get
                ' Copied by LoadProperties and applied to the live item when set after loading.
                Return Me._DesignerItem.FontSize
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.FontSize = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Shadows Property ForeColor() As Integer
            Get
                ' Integer SBO colour that shadows the TextBox Color property in the same way as
                ' BackColor.
                Return Me._DesignerItem.ForeColor
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.ForeColor = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property FromPane() As Integer
            Get
                ' LoadControlSBOByPanel overwrites this on a new item with CurrentPane, and the
                ' search picture takes its panes from the live item rather than from here.
                Return Me._DesignerItem.FromPane
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.FromPane = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SBO Item 
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Shadows ReadOnly Property Height() As Integer
            Get
                ' Read-only and read from _Item; the designer height arrives through Size instead,
                ' so after loading this reports the live item's height.
                Return Me._Item.Height
            End Get
        End Property

        ''' <summary>
        ''' Propriedade do SBO Item 
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
          System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Left() As Integer
            Get
                ' Live Left after loading; the designer value is set through Location, so Location
                ' (20, 35) gives Left 20.
                Return Me._Item.Left
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property LinkTo() As String
            Get
                ' LoadProperties copies this to the item only when it is not empty.
                Return Me._DesignerItem.LinkTo
            End Get
            Set(ByVal value As String)
                Me._DesignerItem.LinkTo = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property RightJustified() As Boolean
            Get
                Return Me._DesignerItem.RightJustified
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.RightJustified = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SBO Item
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Specific() As Object
            Get
                ' Returns the item's Specific object, the same value the load methods store in
                ' _ComboBox.
                Return Me._Item.Specific
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Overloads Property TextStyle() As SAPbouiCOM.BoTextStyle
            Get
                ' The getter converts the stored value to BoTextStyle so the property grid shows
                ' the enumeration.
                Return CType(Me._DesignerItem.TextStyle, SAPbouiCOM.BoTextStyle)
            End Get
            Set(ByVal value As SAPbouiCOM.BoTextStyle)
                Me._DesignerItem.TextStyle = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SAPbouiCOM.Item
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Top() As Integer
            Get
                ' Live Top after loading; the search picture is placed 2 pixels below it.
                Return Me._Item.Top
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property ToPane() As Integer
            Get
                ' Like FromPane, replaced by CurrentPane on items created through
                ' LoadControlSBOByPanel.
                Return Me._DesignerItem.ToPane
            End Get
            Set(ByVal value As Integer)
                Me._DesignerItem.ToPane = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SAPbouiCOM.Item
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public ReadOnly Property Type() As SAPbouiCOM.BoFormItemTypes
            Get
                ' Read from _Item; for an item added by the load methods it is the combo box type
                ' passed to Items.Add.
                Return Me._Item.Type
            End Get
        End Property

        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Property Visible() As Boolean
            Get
                Return Me._DesignerItem.Visible
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerItem.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SAPbouiCOM.Item
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Shadows ReadOnly Property Width() As Integer
            Get
                ' Live Width after loading; GetSearchItem uses it to place the search picture past
                ' the combo's right edge.
                Return Me._Item.Width
            End Get
        End Property

        ''' <summary>
        ''' Propriedade do SBO Item
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Overloads Property Size() As System.Drawing.Size
            Get
                ' Keeps the TextBox size and the SBO height and width in step, so resizing on the
                ' design surface becomes the size LoadProperties copies.
                Return MyBase.Size
            End Get
            Set(ByVal value As System.Drawing.Size)
                MyBase.Size = value
                Me._DesignerItem.Height = value.Height
                Me._DesignerItem.Width = value.Width
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SBO Item
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("SBO Item"), _
            System.ComponentModel.Description("Propriedade do SBO Item")> _
        Public Overloads Property Location() As System.Drawing.Point
            Get
                ' Same mirroring for position: the design-surface X and Y become the SBO Left and
                ' Top.
                Return MyBase.Location
            End Get
            Set(ByVal value As System.Drawing.Point)
                MyBase.Location = value
                Me._DesignerItem.Left = value.X
                Me._DesignerItem.Top = value.Y
            End Set
        End Property

#End Region

#Region "SBOComboBox"

        <System.ComponentModel.Category("SBO ComboBox"), _
             System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public Property ShowSearchIconOnGotFocus() As Boolean
            Get
                ' Turns on the search picture shown during focus; it only acts when WithEvents
                ' delivers the focus events.
                Return _ShowSearchIconOnGotFocus
            End Get
            Set(ByVal value As Boolean)
                _ShowSearchIconOnGotFocus = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO ComboBox"), _
            System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public Property DataSourceUID() As String
            Get
                ' Left empty, LoadComboBox creates and binds a user data source named DS plus the
                ' first 8 characters of Name.
                Return _DataSourceUID
            End Get
            Set(ByVal value As String)
                _DataSourceUID = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO ComboBox"), _
            System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public Property DataSourceTableName() As String
            Get
                ' Empty by default and passed as the table name to SetBound.
                Return _DataSourceTableName
            End Get
            Set(ByVal value As String)
                _DataSourceTableName = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO ComboBox"), _
            System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public Property TypeDataSource() As SAPbouiCOM.BoDataType
            Get
                ' Used only when LoadComboBox creates the user data source.
                Return _TypeDataSource
            End Get
            Set(ByVal value As SAPbouiCOM.BoDataType)
                _TypeDataSource = value
            End Set
        End Property

        <System.ComponentModel.Category("SBO ComboBox"), _
            System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public Property LenDataSource() As Integer
            Get
                ' Values of zero or less make LoadComboBox use 254.
                Return _LenDataSource
            End Get
            Set(ByVal value As Integer)
                _LenDataSource = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SAPbouiCOM.ComboBox
        ''' </summary>
        <System.ComponentModel.Category("SBO ComboBox"), _
        System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public ReadOnly Property SBOComboBox() As SAPbouiCOM.IComboBox
            Get
                ' Before loading this returns the constructor's SBOComboBox object, afterwards the
                ' combo taken from the item's Specific.
                Return Me._ComboBox
            End Get
        End Property

        <System.ComponentModel.Category("SBO ComboBox"), _
            System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public Property Active() As Boolean
            Get
                ' Stored on _DesignerComboBox; LoadComboBox does not copy it, so it reaches the
                ' form only when set after loading.
                Return Me._DesignerComboBox.Active
            End Get
            Set(ByVal value As Boolean)
                Me._DesignerComboBox.Active = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SAPbouiCOM.ComboBox
        ''' </summary>
        <System.ComponentModel.Category("SBO ComboBox"), _
            System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public ReadOnly Property DataBind() As SAPbouiCOM.DataBind
            Get
                ' Read from _ComboBox, which carries the SetBound call only for an item created by
                ' the load methods.
                Return Me._ComboBox.DataBind
            End Get
        End Property

        ''' <summary>
        ''' Propriedade do SAPbouiCOM.ComboBox
        ''' </summary>
        <System.ComponentModel.Category("SBO ComboBox"), _
            System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public Property TabOrder() As Integer
            Get
                ' The one ComboBox property LoadComboBox copies onto a new item.
                Return Me._DesignerComboBox.TabOrder
            End Get
            Set(ByVal value As Integer)
                Me._DesignerComboBox.TabOrder = value
            End Set
        End Property

        ''' <summary>
        ''' Propriedade do SAPbouiCOM.ComboBox
        ''' </summary>
        <System.ComponentModel.Category("SBO ComboBox"), _
            System.ComponentModel.Description("Propriedade do SBO ComboBox")> _
        Public ReadOnly Property ValidValues() As SAPbouiCOM.ValidValues
            Get
                ' Returned from _DesignerComboBox, so values added after loading go to the live
                ' combo, while values added before loading stay on the constructor's object.
                Return Me._DesignerComboBox.ValidValues
            End Get
        End Property

#End Region

#Region "SBO Events"

        ''' <summary>
        ''' Each event passes on the form UID, the event record and BubbleEvent from the SBO item
        ''' event, and is raised only from the handler below.
        ''' </summary>
        <System.ComponentModel.Category("SBO Event"), _
        System.ComponentModel.Description("Evento do SBO Item")> _
        Public Event et_CLICK As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
        Public Event et_COMBO_SELECT As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
            Public Event et_DOUBLE_CLICK As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
            Public Event et_GOT_FOCUS As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
            Public Event et_ITEM_PRESSED As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
            Public Event et_KEY_DOWN As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
            Public Event et_LOST_FOCUS As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
            Public Event et_RIGHT_CLICK As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
            Public Event et_VALIDATE As ApplicationAdapter.SBOItemEvent
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
            Public Event et_ALL_EVENTS As ApplicationAdapter.SBOItemEvent

        ''' <summary>
        ''' Called for every item event of the application once WithEvents is set, so the tests
        ''' below drop events from other forms and items. Events for this item are raised as the
        ''' matching et_* event; a disposed adapter, a missing designer item or a disabled one stops
        ''' them.
        ''' </summary>
        Private Sub _SBOApplicationWithEvents_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplicationWithEvents.ItemEvent
            If Me._Disposed Then Return

            ' Matching uses Name because that was the UID given to Items.Add.
            If FormUID = Me.SBOForm.UniqueID AndAlso (pVal.ItemUID = Me.Name) Then
                If Me._DesignerItem Is Nothing Then Return
                If Not Me._DesignerItem.Enabled Then Return

                Select Case pVal.EventType
                    Case SAPbouiCOM.BoEventTypes.et_CLICK : RaiseEvent et_CLICK(FormUID, pVal, BubbleEvent)
                    Case SAPbouiCOM.BoEventTypes.et_COMBO_SELECT : RaiseEvent et_COMBO_SELECT(FormUID, pVal, BubbleEvent)
                    Case SAPbouiCOM.BoEventTypes.et_DOUBLE_CLICK : RaiseEvent et_DOUBLE_CLICK(FormUID, pVal, BubbleEvent)
                    ' ActionSuccess limits the icon toggle to focus changes that completed; the
                    ' et_GOT_FOCUS event is raised whether or not the icon changed.
                    Case SAPbouiCOM.BoEventTypes.et_GOT_FOCUS
                        If ShowSearchIconOnGotFocus AndAlso pVal.ActionSuccess Then SetSearchIconVisible(True)
                        RaiseEvent et_GOT_FOCUS(FormUID, pVal, BubbleEvent)
                    Case SAPbouiCOM.BoEventTypes.et_ITEM_PRESSED : RaiseEvent et_ITEM_PRESSED(FormUID, pVal, BubbleEvent)
                    Case SAPbouiCOM.BoEventTypes.et_KEY_DOWN : RaiseEvent et_KEY_DOWN(FormUID, pVal, BubbleEvent)
                    Case SAPbouiCOM.BoEventTypes.et_LOST_FOCUS
                        ' Hiding uses the same flag as showing, so the picture is hidden on a
                        ' completed loss of focus only while ShowSearchIconOnGotFocus is on.
                        If ShowSearchIconOnGotFocus AndAlso pVal.ActionSuccess Then SetSearchIconVisible(False)
                        RaiseEvent et_LOST_FOCUS(FormUID, pVal, BubbleEvent)
                    Case SAPbouiCOM.BoEventTypes.et_RIGHT_CLICK : RaiseEvent et_RIGHT_CLICK(FormUID, pVal, BubbleEvent)
                    Case SAPbouiCOM.BoEventTypes.et_VALIDATE : RaiseEvent et_VALIDATE(FormUID, pVal, BubbleEvent)
                    ' Raised only for an event whose type is et_ALL_EVENTS itself; other event
                    ' types do not also raise it.
                    Case SAPbouiCOM.BoEventTypes.et_ALL_EVENTS : RaiseEvent et_ALL_EVENTS(FormUID, pVal, BubbleEvent)

                End Select
            End If

            ' Only this form's icon counts. _SearchUID stays Nothing until GetSearchItem has run
            ' for the first time, which happens on the first successful focus change with
            ' ShowSearchIconOnGotFocus on.
            If FormUID = Me.SBOForm.UniqueID AndAlso pVal.ItemUID = _SearchUID Then
                ' Icon clicks carry the picture's UID rather than Name, so they skip the Enabled
                ' check above and are raised even while the combo is disabled.
                If pVal.EventType = SAPbouiCOM.BoEventTypes.et_CLICK Then RaiseEvent et_SEARCH_CLICK(FormUID, pVal, BubbleEvent)
            End If
        End Sub

        ''' <summary>
        ''' Raised from the handler when the search picture is clicked.
        ''' </summary>
        <System.ComponentModel.Category("SBO Event"), _
            System.ComponentModel.Description("Evento do SBO Item")> _
        Public Event et_SEARCH_CLICK As ApplicationAdapter.SBOItemEvent


#End Region

#Region "Inside"
        ''' <summary>
        ''' Remembers the last UID passed to GetSearchItem, which is how the handler recognises
        ''' clicks on the picture; cleared in Dispose.
        ''' </summary>
        Dim _SearchUID As String
        ''' <summary>
        ''' Shows or hides the search picture; any exception is written to the console and otherwise
        ''' ignored, so the focus event is still raised afterwards.
        ''' </summary>
        Private Sub SetSearchIconVisible(ByVal Value As Boolean)
            Try
                Dim SearchUid As String = SearchHelper.GetSearchIconUID(Me.UniqueID)
                Dim SearchItem As SAPbouiCOM.Item = GetSearchItem(SearchUid)
                SearchItem.Visible = Value
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End Sub
        Private Function GetSearchItem(ByVal SearchUID As String) As SAPbouiCOM.Item
            ' Stored before the lookup so icon clicks are matched even on the call that creates
            ' the picture.
            _SearchUID = SearchUID
            Try
                ' An exception from Items.Item is taken to mean no item with that UID exists yet,
                ' and the Catch creates it.
                Return Me.SBOForm.Items.Item(SearchUID)
            Catch
                ' The picture is 10 by 10 and uses the combo's panes, so it appears and disappears
                ' with the combo on a paned form.
                Dim SearchItem As SAPbouiCOM.Item = Me.SBOForm.Items.Add(SearchUID, SAPbouiCOM.BoFormItemTypes.it_PICTURE)
                SearchItem.FromPane = Me.SBOItem.FromPane
                SearchItem.ToPane = Me.SBOItem.ToPane
                SearchItem.Height = 10
                SearchItem.Width = 10
                ' Placed 2 pixels right of the combo and 2 below its top: a combo at Left 100,
                ' Width 80, Top 50 gets a picture at Left 182, Top 52.
                SearchItem.Top = Me.SBOItem.Top + 2
                SearchItem.Left = Me.SBOItem.Left + Me.SBOItem.Width + 2
                Dim Picture As SAPbouiCOM.IPictureBox = SearchItem.Specific
                ' The image file name comes from SearchHelper, as does the picture's UID in
                ' SetSearchIconVisible.
                Picture.Picture = SearchHelper.GetSearchIconFileName
                Return SearchItem
            End Try
        End Function

#End Region 'Inside

#Region "TextBox Properties"

        ''' <summary>
        ''' The TextBox members in this region are shadowed, hidden from the property grid and
        ''' marked Obsolete, so code using them gets a compiler warning and the designer does not
        ''' offer them; most are read-only and just return the base value.
        ''' </summary>
        <System.ComponentModel.Browsable(False), _
        System.ComponentModel.Localizable(False), _
        System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property AccessibleDescription() As String
            Get
                Return MyBase.AccessibleDescription
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
            Public Shadows ReadOnly Property AccessibleName() As String
            Get
                Return MyBase.AccessibleName
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
        System.ComponentModel.Localizable(False), _
        System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property AccessibleRole() As String
            Get
                Return MyBase.AccessibleRole
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property CausesValidation() As Boolean
            Get
                Return MyBase.CausesValidation
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property Tag() As Object
            Get
                Return MyBase.Tag
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property DataBindings() As System.Windows.Forms.ControlBindingsCollection
            Get
                Return MyBase.DataBindings
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property AutoSize() As Boolean
            Get
                Return MyBase.AutoSize
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property Margin() As System.Windows.Forms.Padding
            Get
                Return MyBase.Margin
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property MaximumSize() As System.Drawing.Size
            Get
                Return MyBase.MaximumSize
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property MinimumSize() As System.Drawing.Size
            Get
                Return MyBase.MinimumSize
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property Padding() As System.Windows.Forms.Padding
            Get
                Return MyBase.Padding
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property AllowDrop() As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property ContextMenuStrip() As System.Windows.Forms.ContextMenuStrip
            Get
                Return MyBase.ContextMenuStrip
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property DoubleBuffered() As Boolean
            Get
                Return MyBase.DoubleBuffered
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property ImeMode() As System.Windows.Forms.ImeMode
            Get
                Return MyBase.ImeMode
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property BackgroundImage() As System.Drawing.Image
            Get
                Return MyBase.BackgroundImage
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property BackgroundImageLayout() As System.Windows.Forms.ImageLayout
            Get
                Return MyBase.BackgroundImageLayout
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property Cursor() As System.Windows.Forms.Cursor
            Get
                Return MyBase.Cursor
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property Font() As System.Drawing.Font
            Get
                Return MyBase.Font
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property RightToLeft() As System.Windows.Forms.RightToLeft
            Get
                Return MyBase.RightToLeft
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property UseWaitCursor() As Boolean
            Get
                Return MyBase.UseWaitCursor
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property AutoCompleteCustomSource() As System.Windows.Forms.AutoCompleteStringCollection
            Get
                Return MyBase.AutoCompleteCustomSource
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property MaxLength() As Integer
            Get
                Return MyBase.MaxLength
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property AutoCompleteMode() As System.Windows.Forms.AutoCompleteMode
            Get
                Return MyBase.AutoCompleteMode
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property AutoCompleteSource() As System.Windows.Forms.AutoCompleteSource
            Get
                Return MyBase.AutoCompleteSource
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property Anchor() As System.Windows.Forms.AnchorStyles
            Get
                Return MyBase.Anchor
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows Property TabIndex() As Integer
            Get
                ' Unlike most members here, TabIndex and Dock keep a setter that passes to the
                ' base control; SBO tab order goes through TabOrder instead.
                Return MyBase.TabIndex
            End Get
            Set(ByVal value As Integer)
                MyBase.TabIndex = value
            End Set
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Shadows ReadOnly Property TabStop() As Boolean
            Get
                Return MyBase.TabStop
            End Get
        End Property

        <System.ComponentModel.Browsable(False), _
            System.ComponentModel.Localizable(False), _
            System.Obsolete("Não compatível com SAPbo")> _
        Public Overloads Property Dock() As System.Windows.Forms.DockStyle
            Get
                Return MyBase.Dock
            End Get
            Set(ByVal value As System.Windows.Forms.DockStyle)
                MyBase.Dock = value
            End Set
        End Property

#End Region

#Region "IDisposable"

        ''' <summary>
        ''' Checked first by Dispose and by the event handler, so events arriving after disposal are
        ''' ignored.
        ''' </summary>
        Dim _Disposed As Boolean = False

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' A second call returns at once, so the base Dispose runs a single time.
            If _Disposed Then Return

            If disposing Then
                ' Clearing the WithEvents field detaches the ItemEvent handler.
                _SBOApplicationWithEvents = Nothing
                _SearchUID = Nothing
                _Item = Nothing
                _ComboBox = Nothing
                _DesignerItem = Nothing
                _DesignerComboBox = Nothing
                _Form = Nothing
                _SBOApplication = Nothing
            End If

            ' Set whether or not disposing is True, so a call with False also marks the adapter
            ' disposed.
            _Disposed = True

            MyBase.Dispose(disposing)
        End Sub

        Public Overloads Sub Dispose()
            ' Calls the protected overload with True and tells the garbage collector that no
            ' finalizer run is needed.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
