''' <summary>
''' Checks that a property setter raises PropertyChanged only when the value really differs, and
''' that change flags are kept only while watching is on, both for the order and for a line already
''' in its collection.
''' </summary>
Public Class ModelBaseTests

    <Fact>
    Public Sub SetFieldRaisesOnChangeAndMarksChangesOnlyWhileWatching()
        Dim order As New OrderModel With {.Description = "Caneta"}
        Dim line As New LineModel
        order.Lines.Add(line)
        Dim raised As New List(Of String)
        AddHandler order.PropertyChanged, Sub(sender, e) raised.Add(e.PropertyName)

        order.Description = "Caneta"
        Assert.Empty(raised)
        order.Description = "Lápis"
        Assert.Equal({"Description"}, raised)
        Assert.False(order.HasPropertiesChanged)

        order.SetWatchingChangesOn(True)
        order.Amount = 1
        line.Code = "A1"
        Assert.True(order.HasPropertiesChanged)
        Assert.True(line.HasPropertiesChanged)
        ' Turning watching off clears the flags on both the order and its line, and later edits
        ' leave them clear.
        order.SetWatchingChangesOn(False)
        Assert.False(order.HasPropertiesChanged)
        Assert.False(line.HasPropertiesChanged)
        line.Code = "A2"
        Assert.False(line.HasPropertiesChanged)
    End Sub

End Class
