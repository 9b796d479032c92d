Namespace My.Resources

    ''' <summary>
    ''' The library's pictures, kept in Resources.resx as PNG bytes and handed out as images.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCode(),
     Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private _ResourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _ResourceManager Is Nothing Then
                    _ResourceManager = New Global.System.Resources.ResourceManager("B1.Forms.Resources", GetType(Resources).Assembly)
                End If
                Return _ResourceManager
            End Get
        End Property

        Private Function GetImage(Name As String) As Global.System.Drawing.Bitmap
            Dim bytes = CType(ResourceManager.GetObject(Name), Byte())
            Return New Global.System.Drawing.Bitmap(New Global.System.IO.MemoryStream(bytes))
        End Function

        Friend ReadOnly Property KnowledgeBase() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("KnowledgeBase")
            End Get
        End Property

        Friend ReadOnly Property Search() As Global.System.Drawing.Bitmap
            Get
                Return GetImage("Search")
            End Get
        End Property

    End Module

End Namespace
