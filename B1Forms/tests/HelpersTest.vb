Imports B1.Forms.Helpers

Public Class HelpersTest
    <Fact>
    Public Sub FlushMemoryReturnsUnderMono()
        ' Passes as long as FlushMemory returns without throwing; nothing else is checked.
        GCHelper.FlushMemory()
    End Sub

    <Fact>
    Public Sub Base64RoundTripsTextThroughUtf8()
        ' The text contains characters outside ASCII, so the expected string pins the byte
        ' encoding as well as the Base64 step.
        Assert.Equal("QcOnw6NvIGNvbmNsdcOtZGEg4pyT", Base64Helper.Encode("Ação concluída ✓"))
        Assert.Equal("Ação concluída ✓", Base64Helper.Decode("QcOnw6NvIGNvbmNsdcOtZGEg4pyT"))
    End Sub

    <Fact>
    Public Sub Base64DecodeRefusesTextThatIsNotBase64()
        ' Spaces and accented letters fall outside the Base64 alphabet, and a FormatException is
        ' expected instead of some decoded text.
        Assert.Throws(Of FormatException)(Function() Base64Helper.Decode("não é base64"))
    End Sub
End Class
