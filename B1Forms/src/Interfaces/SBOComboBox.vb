' Implements the combo box interface as an in-memory placeholder. Active and TabOrder keep
' whatever is set. DataBind, Selected and Value always return Nothing, and both selection methods
' do nothing.
Namespace Interfaces
Public Class SBOComboBox
    Implements SAPbouiCOM.IComboBox
    Private _Active As Boolean = False
    Private _TabOrder As Integer = 0
    Private _ValidValues As SAPbouiCOM.ValidValues


    Public Property Active As Boolean Implements SAPbouiCOM.IComboBox.Active
        Get
            Return _Active
        End Get
        Set(ByVal value As Boolean)
            _Active = value
        End Set
    End Property

    Public ReadOnly Property DataBind As SAPbouiCOM.DataBind Implements SAPbouiCOM.IComboBox.DataBind
        Get
            Return Nothing
        End Get
    End Property

    Public Property TabOrder As Integer Implements SAPbouiCOM.IComboBox.TabOrder
        Get
            Return _TabOrder
        End Get
        Set(ByVal value As Integer)
            _TabOrder = value
        End Set
    End Property


    ''' <summary>
    ''' Both selection methods ignore their arguments, so Selected and Value stay Nothing afterward.
    ''' </summary>
    Public Sub [Select](ByVal Index As Object, Optional ByVal SearchKey As SAPbouiCOM.BoSearchKey = SAPbouiCOM.BoSearchKey.psk_Index) Implements SAPbouiCOM.IComboBox.Select
    End Sub

    Public ReadOnly Property Selected As SAPbouiCOM.ValidValue Implements SAPbouiCOM.IComboBox.Selected
        Get
            Return Nothing
        End Get
    End Property

    Public Sub SelectExclusive(ByVal Index As Object, Optional ByVal SearchKey As SAPbouiCOM.BoSearchKey = SAPbouiCOM.BoSearchKey.psk_Index) Implements SAPbouiCOM.IComboBox.SelectExclusive
    End Sub

    ''' <summary>
    ''' Reads _ValidValues, which no member of this class assigns, so it yields Nothing.
    ''' </summary>
    Public ReadOnly Property ValidValues As SAPbouiCOM.ValidValues Implements SAPbouiCOM.IComboBox.ValidValues
        Get
            ValidValues = _ValidValues
        End Get
    End Property

    Public ReadOnly Property Value As String Implements SAPbouiCOM.IComboBox.Value
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The empty getter returns the enum's default zero value, and the setter discards its
    ''' argument.
    ''' </summary>
    Public Property ExpandType As SAPbouiCOM.BoExpandType Implements SAPbouiCOM.IComboBox.ExpandType
        Get
        End Get
        Set(ByVal value As SAPbouiCOM.BoExpandType)
        End Set
    End Property

    ''' <summary>
    ''' The empty getter returns Nothing.
    ''' </summary>
    Public ReadOnly Property Item As SAPbouiCOM.Item Implements SAPbouiCOM.IComboBox.Item
        Get
        End Get
    End Property

End Class
End Namespace
