' Implements IStaticText: Caption is auto-implemented and keeps whatever is set, while Item
' returns Nothing.
Imports SAPbouiCOM

Namespace Interfaces
    Public Class SBOStaticText
        Implements IStaticText
        Public Property Caption As String Implements IStaticText.Caption


        Public ReadOnly Property Item As Item Implements IStaticText.Item
            Get
            End Get
        End Property

    End Class
End Namespace
