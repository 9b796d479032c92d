' Gives the search icon's path beside the executable, writing the embedded Search resource there
' only if the file is missing. It builds an icon item ID by appending SI.
Namespace Helpers
Public Class SearchHelper

    Public Shared Function GetSearchIconFileName() As String
        Dim file As String = String.Format("{0}\Search.png", My.Application.Info.DirectoryPath)
        If Not My.Computer.FileSystem.FileExists(file) Then
            My.Resources.Search.Save(file)
        End If
        Return file
    End Function
    Public Shared Function GetSearchIconUID(ByVal UniqueID As String) As String
        Return String.Format("{0}SI", UniqueID)
    End Function
End Class
End Namespace
