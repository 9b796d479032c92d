Namespace Interfaces
''' <summary>
''' Holds edit-text settings in memory for the IEditText interface. Every settable property stores
''' its value in its own field with no check or conversion, and no getter reads another field. The
''' object therefore keeps whatever combination of values it is given, even ones that contradict
''' each other.
''' </summary>
Public Class SBOEditText
    Implements SAPbouiCOM.IEditText

    ''' <summary>
    ''' Active is only a stored flag. Setting it to True gives focus to nothing and leaves every
    ''' other instance's flag unchanged.
    ''' </summary>
    Private _Active As Boolean = False
    ''' <summary>
    ''' BackColor, FontSize and ForeColor start at -1.
    ''' </summary>
    Private _BackColor As Integer = -1
    ''' <summary>
    ''' The two choose-from-list fields start as Nothing, unlike the other strings, which start as
    ''' "".
    ''' </summary>
    Private _ChooseFromListAlias As String
    Private _ChooseFromListUID As String
    Private _FontSize As Integer = -1
    Private _ForeColor As Integer = -1
    ''' <summary>
    ''' ScrollBars starts at sb_None, and the setter stores any value of the enum's type without
    ''' checking it.
    ''' </summary>
    Private _ScrollBars As SAPbouiCOM.BoScrollBars = SAPbouiCOM.BoScrollBars.sb_None
    Private _String As String = ""
    ''' <summary>
    ''' SuppressZeros changes nothing that String or Value return, so zeros stay in the stored text.
    ''' </summary>
    Private _SuppressZeros As Boolean = False
    ''' <summary>
    ''' TabOrder and TextStyle start at 0, unlike the color and font-size fields, which start at -1.
    ''' </summary>
    Private _TabOrder As Integer = 0
    Private _TextStyle As Integer = 0
    Private _Value As String = ""
    ''' <summary>
    ''' There is no setter, so this keeps the enum's zero value.
    ''' </summary>
    Private _PickerType As SAPbouiCOM.BoPickerType
    Private _IsPassword As Boolean = False

    Public Property Active As Boolean Implements SAPbouiCOM.IEditText.Active
        Get
            Return _Active
        End Get
        Set(ByVal value As Boolean)
            _Active = value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is kept, including -1 itself. The getter therefore cannot show whether -1 was
    ''' set by a caller or is still the starting value.
    ''' </summary>
    Public Property BackColor As Integer Implements SAPbouiCOM.IEditText.BackColor
        Get
            Return _BackColor
        End Get
        Set(ByVal value As Integer)
            _BackColor = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing set here comes back as Nothing, so a caller that compares with "" must handle both
    ''' the unset and the empty case.
    ''' </summary>
    Public Property ChooseFromListAlias As String Implements SAPbouiCOM.IEditText.ChooseFromListAlias
        Get
            Return _ChooseFromListAlias
        End Get
        Set(ByVal value As String)
            _ChooseFromListAlias = value
        End Set
    End Property

    Public Property ChooseFromListUID As String Implements SAPbouiCOM.IEditText.ChooseFromListUID
        Get
            Return _ChooseFromListUID
        End Get
        Set(ByVal value As String)
            _ChooseFromListUID = value
        End Set
    End Property

    ''' <summary>
    ''' Always Nothing, because there is no data source.
    ''' </summary>
    Public ReadOnly Property DataBind As SAPbouiCOM.DataBind Implements SAPbouiCOM.IEditText.DataBind
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Zero and negative sizes are stored as given, because nothing limits the range.
    ''' </summary>
    Public Property FontSize As Integer Implements SAPbouiCOM.IEditText.FontSize
        Get
            Return _FontSize
        End Get
        Set(ByVal value As Integer)
            _FontSize = value
        End Set
    End Property

    Public Property ForeColor As Integer Implements SAPbouiCOM.IEditText.ForeColor
        Get
            Return _ForeColor
        End Get
        Set(ByVal value As Integer)
            _ForeColor = value
        End Set
    End Property

    Public Property ScrollBars As SAPbouiCOM.BoScrollBars Implements SAPbouiCOM.IEditText.ScrollBars
        Get
            Return _ScrollBars
        End Get
        Set(ByVal value As SAPbouiCOM.BoScrollBars)
            _ScrollBars = value
        End Set
    End Property

    ''' <summary>
    ''' String and Value are separate fields. Setting one leaves the other unchanged.
    ''' </summary>
    Public Property [String] As String Implements SAPbouiCOM.IEditText.String
        Get
            Return _String
        End Get
        Set(ByVal value As String)
            _String = value
        End Set
    End Property

    Public Property SuppressZeros As Boolean Implements SAPbouiCOM.IEditText.SuppressZeros
        Get
            Return _SuppressZeros
        End Get
        Set(ByVal value As Boolean)
            _SuppressZeros = value
        End Set
    End Property

    ''' <summary>
    ''' Several instances may hold the same tab order, since each one keeps only its own value and
    ''' nothing compares them.
    ''' </summary>
    Public Property TabOrder As Integer Implements SAPbouiCOM.IEditText.TabOrder
        Get
            Return _TabOrder
        End Get
        Set(ByVal value As Integer)
            _TabOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is stored as the style without validation.
    ''' </summary>
    Public Property TextStyle As Integer Implements SAPbouiCOM.IEditText.TextStyle
        Get
            Return _TextStyle
        End Get
        Set(ByVal value As Integer)
            _TextStyle = value
        End Set
    End Property

    ''' <summary>
    ''' For example, setting Value to "10" on a new instance leaves String returning "", so code
    ''' that writes one property and reads the other sees different text.
    ''' </summary>
    Public Property Value As String Implements SAPbouiCOM.IEditText.Value
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing.
    ''' </summary>
    Public Sub ClickPicker() Implements SAPbouiCOM.IEditText.ClickPicker
    End Sub

    ''' <summary>
    ''' PickerType is fixed at the enum's zero value for the object's whole life, whatever other
    ''' properties are set.
    ''' </summary>
    Public ReadOnly Property PickerType As SAPbouiCOM.BoPickerType Implements SAPbouiCOM.IEditText.PickerType
        Get
            Return _PickerType
        End Get
    End Property

    ''' <summary>
    ''' Only stored. Nothing is masked.
    ''' </summary>
    Public Property IsPassword As Boolean Implements SAPbouiCOM.IEditText.IsPassword
        Get
            Return _IsPassword
        End Get
        Set(ByVal value As Boolean)
            _IsPassword = value
        End Set
    End Property

    ''' <summary>
    ''' The getter has no Return, so it yields Nothing.
    ''' </summary>
    Public ReadOnly Property Item As SAPbouiCOM.Item Implements SAPbouiCOM.IEditText.Item
        Get
        End Get
    End Property

End Class
End Namespace
