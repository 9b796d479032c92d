' Implements the SAP Business One UI IForm interface as a plain in-memory object that holds no
' live form. Each settable member, such as Title, Mode, PaneLevel, position and size, writes one
' private field and reads it back unchanged, with no validation and no link between fields.
' Collection and object members return Nothing, flags return False, counters return 0, and the
' methods take no action. No call order is required, and a value written by one caller is exactly
' what the next reader gets.
Imports SAPbouiCOM

Namespace Interfaces
    Public Class SBOForm
        Implements IForm

#Region "Fields"

        ''' <summary>
        ''' Holds whatever item ID string is assigned; it is never checked against Items, which
        ''' returns Nothing.
        ''' </summary>
        Private _ActiveItem As String


        Private _AutoManaged As Boolean


        Private _ClientHeight As Int32


        Private _ClientWidth As Int32


        Private _DefButton As String


        Private _Height As Int32


        Private _Left As Int32


        ''' <summary>
        ''' A new instance reports fm_FIND_MODE until Mode is assigned.
        ''' </summary>
        Private _Mode As BoFormMode = BoFormMode.fm_FIND_MODE


        ''' <summary>
        ''' Starts at 1 rather than 0, so a new instance reports pane level 1.
        ''' </summary>
        Private _PaneLevel As Int32 = 1


        ''' <summary>
        ''' A new instance reports fs_Restore until State is assigned.
        ''' </summary>
        Private _State As BoFormStateEnum = BoFormStateEnum.fs_Restore


        ''' <summary>
        ''' Starts at 15 and is returned unchanged until SupportedModes is set; no code in this
        ''' class reads the value to restrict Mode.
        ''' </summary>
        Private _SupportedModes As Int32 = 15


        Private _Title As String


        Private _Top As Int32


        ''' <summary>
        ''' No member of this class writes this field, so UniqueID returns Nothing on every
        ''' instance.
        ''' </summary>
        Private _UniqueID As String


        ''' <summary>
        ''' Starts True; VisibleEx neither reads nor writes this field.
        ''' </summary>
        Private _Visible As Boolean = True


        Private _Width As Int32


        Private _ReportType As String

#End Region


#Region "Implementation of IForm"

        Public Property ActiveItem As String Implements IForm.ActiveItem
            Set(ByVal value As String)
                _ActiveItem = value
            End Set
            Get
                Return _ActiveItem
            End Get
        End Property

        Public Property AutoManaged As Boolean Implements IForm.AutoManaged
            Set(ByVal value As Boolean)
                _AutoManaged = value
            End Set
            Get
                Return _AutoManaged
            End Get
        End Property


        ''' <summary>
        ''' Return Nothing in a property of enum type yields the enum's zero value, not a null
        ''' reference.
        ''' </summary>
        Public ReadOnly Property BorderStyle As SAPbouiCOM.BoFormBorderStyle Implements IForm.BorderStyle
            Get
                Return Nothing
            End Get
        End Property


        Public ReadOnly Property BusinessObject As SAPbouiCOM.BusinessObject Implements IForm.BusinessObject
            Get
                Return Nothing
            End Get
        End Property


        Public ReadOnly Property ChooseFromLists As SAPbouiCOM.ChooseFromListCollection Implements IForm.ChooseFromLists
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Stored apart from Height; setting either one never changes the other, and the same holds
        ''' for ClientWidth and Width.
        ''' </summary>
        Public Property ClientHeight As Integer Implements IForm.ClientHeight
            Set(ByVal value As Integer)
                _ClientHeight = value
            End Set
            Get
                Return _ClientHeight
            End Get
        End Property

        Public Property ClientWidth As Integer Implements IForm.ClientWidth
            Set(ByVal value As Integer)
                _ClientWidth = value
            End Set
            Get
                Return _ClientWidth
            End Get
        End Property

        ''' <summary>
        ''' Takes no action, so Visible, State and every other field keep their values after a call.
        ''' </summary>
        Public Sub Close() Implements IForm.Close

        End Sub

        Public ReadOnly Property DataBrowser As DataBrowser Implements IForm.DataBrowser
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property DataSources As DataSource Implements IForm.DataSources
            Get
                Return Nothing
            End Get
        End Property

        Public Property DefButton As String Implements IForm.DefButton
            Set(ByVal value As String)
                _DefButton = value
            End Set
            Get
                Return _DefButton
            End Get
        End Property

        Public Sub EnableMenu(ByVal MenuUID As String, ByVal EnableFlag As Boolean) Implements IForm.EnableMenu

        End Sub

        Public Sub Freeze(ByVal newVal As Boolean) Implements IForm.Freeze

        End Sub

        ''' <summary>
        ''' With no Return statement the function yields Nothing, so callers receive a null string
        ''' rather than XML.
        ''' </summary>
        Public Function GetAsXML() As String Implements IForm.GetAsXML

        End Function

        Public Property Height As Integer Implements IForm.Height
            Set(ByVal value As Integer)
                _Height = value
            End Set
            Get
                Return _Height
            End Get
        End Property

        Public ReadOnly Property IsSystem As Boolean Implements IForm.IsSystem
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property Items As Items Implements IForm.Items
            Get
                Return Nothing
            End Get
        End Property

        Public Property Left As Integer Implements IForm.Left
            Set(ByVal value As Integer)
                _Left = value
            End Set
            Get
                Return _Left
            End Get
        End Property

        Public ReadOnly Property Menu As Menus Implements IForm.Menu
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Modal As Boolean Implements IForm.Modal
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Any BoFormMode is stored as given, even one outside SupportedModes, because the two
        ''' values are never compared.
        ''' </summary>
        Public Property Mode As BoFormMode Implements IForm.Mode
            Set(ByVal value As BoFormMode)
                _Mode = value
            End Set
            Get
                Return _Mode
            End Get
        End Property

        Public Property PaneLevel As Integer Implements IForm.PaneLevel
            Set(ByVal value As Integer)
                _PaneLevel = value
            End Set
            Get
                Return _PaneLevel
            End Get
        End Property

        Public Sub Refresh() Implements IForm.Refresh

        End Sub

        Public Sub ResetMenuStatus() Implements IForm.ResetMenuStatus

        End Sub

        ''' <summary>
        ''' Takes no action, so Width and Height keep their old values; assign those properties to
        ''' change the stored size.
        ''' </summary>
        Public Sub Resize(ByVal lWidth As Integer, ByVal lHeight As Integer) Implements IForm.Resize

        End Sub

        Public Sub [Select]() Implements IForm.Select

        End Sub

        Public ReadOnly Property Selected As Boolean Implements IForm.Selected
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property Settings As FormSettings Implements IForm.Settings
            Get
                Return Nothing
            End Get
        End Property

        Public Property State As BoFormStateEnum Implements IForm.State
            Set(ByVal value As BoFormStateEnum)
                _State = value
            End Set
            Get
                Return _State
            End Get
        End Property

        Public Property SupportedModes As Integer Implements IForm.SupportedModes
            Set(ByVal value As Integer)
                _SupportedModes = value
            End Set
            Get
                Return _SupportedModes
            End Get
        End Property

        Public Property Title As String Implements IForm.Title
            Set(ByVal value As String)
                _Title = value
            End Set
            Get
                Return _Title
            End Get
        End Property

        Public Property Top As Integer Implements IForm.Top
            Set(ByVal value As Integer)
                _Top = value
            End Set
            Get
                Return _Top
            End Get
        End Property

        ''' <summary>
        ''' Fixed at 0 like TypeCount, while TypeEx returns Nothing, so no form type can be read
        ''' from this object.
        ''' </summary>
        Public ReadOnly Property Type As Integer Implements IForm.Type
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property TypeCount As Integer Implements IForm.TypeCount
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property TypeEx As String Implements IForm.TypeEx
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property UniqueID As String Implements IForm.UniqueID
            Get
                Return _UniqueID
            End Get
        End Property

        Public Sub Update() Implements IForm.Update

        End Sub

        Public Property Visible As Boolean Implements IForm.Visible
            Set(ByVal value As Boolean)
                _Visible = value
            End Set
            Get
                Return _Visible
            End Get
        End Property

        Public Property Width As Integer Implements IForm.Width
            Set(ByVal value As Integer)
                _Width = value
            End Set
            Get
                Return _Width
            End Get
        End Property

        ''' <summary>
        ''' Stores and returns the string as assigned; it starts as Nothing.
        ''' </summary>
        Public Property ReportType As String Implements IForm.ReportType
            Set(ByVal value As String)
                _ReportType = value
            End Set
            Get
                Return _ReportType
            End Get
        End Property

        Public ReadOnly Property UDFFormUID As String Implements IForm.UDFFormUID
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Method EnableFormatSearch for interface IForm.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub EnableFormatSearch() Implements SAPbouiCOM.IForm.EnableFormatSearch
        End Sub

        ''' <summary>
        ''' The getter has no Return, so it yields 0, and the setter discards the value; MaxWidth
        ''' behaves the same way.
        ''' </summary>
        Public Property MaxHeight As Integer Implements SAPbouiCOM.IForm.MaxHeight
            Get
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property


        Public Property MaxWidth As Integer Implements SAPbouiCOM.IForm.MaxWidth
            Get
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' The getter yields False and the setter discards its value, so VisibleEx stays
        ''' independent of Visible.
        ''' </summary>
        Public Property VisibleEx As Boolean Implements SAPbouiCOM.IForm.VisibleEx
            Get
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

#End Region


    End Class
End Namespace
