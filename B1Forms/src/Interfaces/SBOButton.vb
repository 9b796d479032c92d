Namespace Interfaces
''' <summary>
''' Holds button settings in memory for the IButton interface. Each property reads and writes only
''' its own private field, with no check or conversion, and nothing here touches a form or a live
''' item.
''' </summary>
Public Class SBOButton
    Implements SAPbouiCOM.IButton

    ''' <summary>
    ''' The caption, list UID and image start as empty strings, so a getter read before any set
    ''' returns "" rather than Nothing. A setter given Nothing stores it, and the getter then
    ''' returns Nothing.
    ''' </summary>
    Private _Caption As String = ""
    Private _ChooseFromListUID As String = ""
    Private _Image As String = ""
    ''' <summary>
    ''' Type starts as a caption button, and setting Image never changes it, because the two fields
    ''' are independent.
    ''' </summary>
    Private _Type As SAPbouiCOM.BoButtonTypes = SAPbouiCOM.BoButtonTypes.bt_Caption


    Public Property Caption As String Implements SAPbouiCOM.IButton.Caption
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property

    Public Property ChooseFromListUID As String Implements SAPbouiCOM.IButton.ChooseFromListUID
        Get
            Return _ChooseFromListUID
        End Get
        Set(ByVal value As String)
            _ChooseFromListUID = value
        End Set
    End Property

    Public Property Image As String Implements SAPbouiCOM.IButton.Image
        Get
            Return _Image
        End Get
        Set(ByVal value As String)
            _Image = value
        End Set
    End Property

    Public Property Type As SAPbouiCOM.BoButtonTypes Implements SAPbouiCOM.IButton.Type
        Get
            Return _Type
        End Get
        Set(ByVal value As SAPbouiCOM.BoButtonTypes)
            _Type = value
        End Set
    End Property

    ''' <summary>
    ''' The getter has no Return, so it yields Nothing.
    ''' </summary>
    Public ReadOnly Property Item As SAPbouiCOM.Item Implements SAPbouiCOM.IButton.Item
        Get
        End Get
    End Property

End Class
End Namespace
