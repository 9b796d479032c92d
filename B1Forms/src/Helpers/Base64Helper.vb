' Converts strings to and from Base64, always using UTF-8 for the bytes.
Imports System.Text
Namespace Helpers
Public Class Base64Helper
  Public Shared Function Encode(ByVal str As String) As String
    Dim bytes As Byte() = Encoding.UTF8.GetBytes(str)
    Return Convert.ToBase64String(bytes)
  End Function

  Public Shared Function Decode(ByVal str As String) As String
    Dim bytes As Byte() = Convert.FromBase64String(str)
    Return Encoding.UTF8.GetString(bytes)
  End Function
End Class
End Namespace
