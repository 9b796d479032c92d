' Implements the SAP Business One UI IItem interface as an in-memory item that keeps its layout
' and appearance values in private fields. Each read-write property stores the assigned value and
' returns it unchanged. Defaults apply from construction: 80 wide, 14 high, colors and font size
' at -1, and enabled and visible set. Members that would act on a live item take no action: Click,
' Refresh, Update and the auto-managed attribute pair. Specific, Type and UniqueID return fixed
' values.
Imports SAPbouiCOM

Namespace Interfaces
    Public Class SBOItem
        Implements IItem

#Region "Fields"

        Private _AffectsFormMode As Boolean = True


        ''' <summary>
        ''' BackColor, ForeColor and FontSize all start at -1, which is returned unchanged until
        ''' set; no code here translates it into a color or size.
        ''' </summary>
        Private _BackColor As Int32 = -1


        ''' <summary>
        ''' Description and LinkTo start as empty strings rather than Nothing, so reading them on a
        ''' new item never returns Nothing.
        ''' </summary>
        Private _Description As String = ""


        Private _DisplayDesc As Boolean = False


        Private _Enabled As Boolean = True


        Private _FontSize As Int32 = -1


        Private _ForeColor As Int32 = -1


        ''' <summary>
        ''' FromPane and ToPane both start at 0 and are stored separately; nothing checks that
        ''' FromPane is not greater than ToPane.
        ''' </summary>
        Private _FromPane As Int32 = 0


        ''' <summary>
        ''' A new item is 14 high and, with the Width default, 80 wide, placed at Left 0 and Top 0.
        ''' </summary>
        Private _Height As Int32 = 14


        Private _Left As Int32 = 0


        Private _LinkTo As String = ""


        Private _RightJustified As Boolean = False


        Private _TextStyle As Int32 = 0


        Private _Top As Int32 = 0


        Private _ToPane As Int32 = 0


        Private _Visible As Boolean = True


        Private _Width As Int32 = 80

#End Region


#Region "Implementation of IItem"

        ''' <summary>
        ''' Only the flag is stored; nothing in this class changes a form's mode when the item is
        ''' edited.
        ''' </summary>
        Public Property AffectsFormMode As Boolean Implements IItem.AffectsFormMode

            Set(ByVal value As Boolean)
                _AffectsFormMode = value
            End Set
            Get
                Return _AffectsFormMode
            End Get
        End Property

        Public Property BackColor As Integer Implements IItem.BackColor
            Set(ByVal value As Integer)
                _BackColor = value
            End Set
            Get
                Return _BackColor
            End Get
        End Property

        ''' <summary>
        ''' ClickType defaults to ct_Regular when omitted; the call itself takes no action.
        ''' </summary>
        Public Sub Click(Optional ByVal ClickType As BoCellClickType = BoCellClickType.ct_Regular) Implements IItem.Click

        End Sub

        Public Property Description As String Implements IItem.Description
            Set(ByVal value As String)
                _Description = value
            End Set
            Get
                Return _Description
            End Get
        End Property

        Public Property DisplayDesc As Boolean Implements IItem.DisplayDesc
            Set(ByVal value As Boolean)
                _DisplayDesc = value
            End Set
            Get
                Return _DisplayDesc
            End Get
        End Property

        Public Property Enabled As Boolean Implements IItem.Enabled
            Set(ByVal value As Boolean)
                _Enabled = value
            End Set
            Get
                Return _Enabled
            End Get
        End Property

        Public Property FontSize As Integer Implements IItem.FontSize
            Set(ByVal value As Integer)
                _FontSize = value
            End Set
            Get
                Return _FontSize
            End Get
        End Property

        Public Property ForeColor As Integer Implements IItem.ForeColor
            Set(ByVal value As Integer)
                _ForeColor = value
            End Set
            Get
                Return _ForeColor
            End Get
        End Property

        Public Property FromPane As Integer Implements IItem.FromPane
            Set(ByVal value As Integer)
                _FromPane = value
            End Set
            Get
                Return _FromPane
            End Get
        End Property

        ''' <summary>
        ''' No Return statement, so the result is the zero value of BoModeVisualBehavior, whatever
        ''' was passed to SetAutoManagedAttribute.
        ''' </summary>
        Public Function GetAutoManagedAttribute(ByVal AttrType As BoAutoManagedAttr, ByVal Mode As BoAutoFormMode) As BoModeVisualBehavior Implements IItem.GetAutoManagedAttribute

        End Function

        Public Property Height As Integer Implements IItem.Height
            Set(ByVal value As Integer)
                _Height = value
            End Set
            Get
                Return _Height
            End Get
        End Property

        Public Property Left As Integer Implements IItem.Left
            Set(ByVal value As Integer)
                _Left = value
            End Set
            Get
                Return _Left
            End Get
        End Property

        Public Property LinkTo As String Implements IItem.LinkTo
            Set(ByVal value As String)
                _LinkTo = value
            End Set
            Get
                Return _LinkTo
            End Get
        End Property

        Public Sub Refresh() Implements IItem.Refresh

        End Sub

        Public Property RightJustified As Boolean Implements IItem.RightJustified
            Set(ByVal value As Boolean)
                _RightJustified = value
            End Set
            Get
                Return _RightJustified
            End Get
        End Property

        ''' <summary>
        ''' Discards AttrType, ModeMask and Behavior; no field records them, so
        ''' GetAutoManagedAttribute cannot return them.
        ''' </summary>
        Public Sub SetAutoManagedAttribute(ByVal AttrType As BoAutoManagedAttr, ByVal ModeMask As Integer, ByVal Behavior As BoModeVisualBehavior) Implements IItem.SetAutoManagedAttribute

        End Sub

        ''' <summary>
        ''' Always Nothing, so casting Specific to a control type yields Nothing.
        ''' </summary>
        Public ReadOnly Property Specific As Object Implements IItem.Specific
            Get
                Return Nothing
            End Get
        End Property

        Public Property TextStyle As Integer Implements IItem.TextStyle
            Set(ByVal value As Integer)
                _TextStyle = value
            End Set
            Get
                Return _TextStyle
            End Get
        End Property

        Public Property Top As Integer Implements IItem.Top
            Set(ByVal value As Integer)
                _Top = value
            End Set
            Get
                Return _Top
            End Get
        End Property

        Public Property ToPane As Integer Implements IItem.ToPane
            Set(ByVal value As Integer)
                _ToPane = value
            End Set
            Get
                Return _ToPane
            End Get
        End Property

        ''' <summary>
        ''' Nothing converts to the zero value of BoFormItemTypes.
        ''' </summary>
        Public ReadOnly Property Type As BoFormItemTypes Implements IItem.Type
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Returns String.Empty rather than Nothing, so every instance reports the same ID.
        ''' </summary>
        Public ReadOnly Property UniqueID As String Implements IItem.UniqueID
            Get
                Return String.Empty
            End Get
        End Property

        Public Sub Update() Implements IItem.Update

        End Sub

        Public Property Visible As Boolean Implements IItem.Visible
            Set(ByVal value As Boolean)
                _Visible = value
            End Set
            Get
                Return _Visible
            End Get
        End Property

        ''' <summary>
        ''' Starts at 80 and is stored without any check against Left or the form's size.
        ''' </summary>
        Public Property Width As Integer Implements IItem.Width
            Set(ByVal value As Integer)
                _Width = value
            End Set
            Get
                Return _Width
            End Get
        End Property

#End Region

    End Class
End Namespace
