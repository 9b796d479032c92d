' Implements the folder interface as an in-memory placeholder. Caption, ValOff and ValOn store
' what is set, DataBind returns Nothing, Selected is always False, and GroupWith and Select do
' nothing.
Namespace Interfaces

Public Class SBOFolder
    Implements SAPbouiCOM.IFolder
    Private _Caption As String
    Private _ValOff As String
    Private _ValOn As String

    Public Property Caption As String Implements SAPbouiCOM.IFolder.Caption
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property

    Public ReadOnly Property DataBind As SAPbouiCOM.DataBind Implements SAPbouiCOM.IFolder.DataBind
        Get
            Return Nothing
        End Get
    End Property

    Public Sub GroupWith(ByVal TargetUID As String) Implements SAPbouiCOM.IFolder.GroupWith
    End Sub

    ''' <summary>
    ''' Selecting has no effect, so Selected remains False.
    ''' </summary>
    Public Sub [Select]() Implements SAPbouiCOM.IFolder.Select
    End Sub

    Public ReadOnly Property Selected As Boolean Implements SAPbouiCOM.IFolder.Selected
        Get
            Return False
        End Get
    End Property

    Public Property ValOff As String Implements SAPbouiCOM.IFolder.ValOff
        Get
            Return _ValOff
        End Get
        Set(ByVal value As String)
            _ValOff = value
        End Set
    End Property

    Public Property ValOn As String Implements SAPbouiCOM.IFolder.ValOn
        Get
            Return _ValOn
        End Get
        Set(ByVal value As String)
            _ValOn = value
        End Set
    End Property

    ''' <summary>
    ''' AutoPaneSelection and Pane both have empty accessors: reads give False and 0, and written
    ''' values are dropped.
    ''' </summary>
    Public Property AutoPaneSelection As Boolean Implements SAPbouiCOM.IFolder.AutoPaneSelection
        Get
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Property Pane As Integer Implements SAPbouiCOM.IFolder.Pane
        Get
        End Get
        Set(ByVal value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' The empty getter returns Nothing.
    ''' </summary>
    Public ReadOnly Property Item As SAPbouiCOM.Item Implements SAPbouiCOM.IFolder.Item
        Get
        End Get
    End Property

End Class
End Namespace
