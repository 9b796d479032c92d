Imports B1.Forms.Adapters

Public Class SmokeForm
    Inherits FormAdapter
    Friend txtCode As EditTextAdapter
    Public Sub New()
        MyBase.New()
        txtCode = New EditTextAdapter() With {.Name = "txtCode"}
        txtCode.Location = New System.Drawing.Point(10, 10)
        Controls.Add(txtCode)
        Name = "SmokeForm"
        Title = "Smoke"
        Size = New System.Drawing.Size(300, 200)
        [WithEvents] = True
    End Sub
End Class

Public Class SmokeTest
    <Fact>
    Public Sub ShowsAForm()
        Dim f As New SmokeForm
        f.Show()
        Dim form = ApplicationAdapter.GetApplication().Forms.Item(f.UniqueID)
        Assert.Equal("Smoke", form.Title)
        Assert.Equal(226, form.Height)
        Console.WriteLine(form.GetAsXML())
        form.Close()
        Assert.True(f.IsDisposed)
    End Sub
End Class
