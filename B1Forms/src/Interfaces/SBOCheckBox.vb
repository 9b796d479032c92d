Namespace Interfaces
''' <summary>
''' Keeps a check box's caption, state and on and off values in its own fields. None of its members
''' reads or writes a client form, so values set here reach no screen.
''' </summary>
Public Class SBOCheckBox
    Implements SAPbouiCOM.ICheckBox
    ''' <summary>
    ''' The only state: each property below reads or writes exactly one of these fields.
    ''' </summary>
    Private _Caption As String
    Private _Checked As Boolean
    Private _ValOff As String
    Private _ValOn As String

    Public Property Caption As String Implements SAPbouiCOM.ICheckBox.Caption
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property

    ''' <summary>
    ''' Checked is independent of ValOn and ValOff: setting it neither reads nor changes them, and
    ''' they never change it.
    ''' </summary>
    Public Property Checked As Boolean Implements SAPbouiCOM.ICheckBox.Checked
        Get
            Return _Checked
        End Get
        Set(ByVal value As Boolean)
            _Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Always Nothing, because there is no data source.
    ''' </summary>
    Public ReadOnly Property DataBind As SAPbouiCOM.DataBind Implements SAPbouiCOM.ICheckBox.DataBind
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' ValOff and ValOn are Nothing until set, because they are unassigned String fields.
    ''' </summary>
    Public Property ValOff As String Implements SAPbouiCOM.ICheckBox.ValOff
        Get
            Return _ValOff
        End Get
        Set(ByVal value As String)
            _ValOff = value
        End Set
    End Property

    Public Property ValOn As String Implements SAPbouiCOM.ICheckBox.ValOn
        Get
            Return _ValOn
        End Get
        Set(ByVal value As String)
            _ValOn = value
        End Set
    End Property

    ''' <summary>
    ''' The getter has no Return, so it yields Nothing.
    ''' </summary>
    Public ReadOnly Property Item As SAPbouiCOM.Item Implements SAPbouiCOM.ICheckBox.Item
        Get
        End Get
    End Property

End Class
End Namespace
