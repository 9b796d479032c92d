Imports B1.Forms.Adapters
Imports B1.Forms.MVVM.Models
Imports B1.Forms.MVVM.Views
Imports SAPbouiCOM

''' <summary>
''' Plain class with no base: Order puts Name before Code, ColumnDescription sets Code's title, and
''' NotShown, having no ControlMap, gets no column.
''' </summary>
Public Class ZoomItem
    <ControlMap(Order:=1, ColumnDescription:="Código")>
    Public Property Code As String
    <ControlMap(Order:=0)>
    Public Property Name As String
    Public Property NotShown As String
End Class

Public Class ViewsTests

    <Fact>
    Public Sub TextViewerShowsTheTextAndClosesOnFechar()
        Dim view As New TextViewerView
        ' Line breaks in the text reach the txt1 box unchanged.
        view.Show("linha 1" & vbCrLf & "linha 2")
        Dim uid = view.UniqueID
        Dim form = Client.Forms.Item(uid)
        Assert.Equal("Visualizador de Texto", form.Title)
        ' Left is half the space the desktop leaves beside 974, through CInt; a 1920 desktop gives
        ' 473.
        Assert.Equal(CInt((Client.Desktop.Width - 974) / 2), form.Left)
        Assert.Equal("linha 1" & vbCrLf & "linha 2", CType(form.Items.Item("txt1").Specific, IEditText).Value)

        Person.Click(uid, "btnFechar")
        ' Fechar closes the client form, disposes the view and clears SBOForm.
        Assert.Throws(Of Runtime.InteropServices.COMException)(Function() Client.Forms.Item(uid))
        Assert.True(view.IsDisposed)
        Assert.Null(view.SBOForm)

        ' Not built from the cache: the next viewer takes its own designer values.
        Dim again As New TextViewerView With {.Title = "Log"}
        again.Show("c")
        Assert.Equal("Log", Client.Forms.Item(again.UniqueID).Title)
        Person.Close(again.UniqueID)
    End Sub

    <Fact>
    Public Sub TextViewerWritesAFailureWhileOpeningToTheStatusBar()
        Dim view As New TextViewerView
        view.Show("a")
        Dim uid = view.UniqueID
        Try
            ' Showing a viewer that is already open throws nothing here; the failure goes to the
            ' status bar instead.
            view.Show("b")
            Assert.Equal("Formulário 'Visualizador de Texto' já aberto.", Person.StatusBar)
        Finally
            Person.Close(uid)
        End Try
    End Sub

    ''' <summary>
    ''' Shows three items and appends each index the view hands on to chosen, so tests can check
    ''' which rows were picked.
    ''' </summary>
    Private Shared Function ShowZoom(chosen As List(Of Integer)) As ZoomView
        Dim items As New List(Of ZoomItem) From {
            New ZoomItem With {.Code = "A1", .Name = "Alfa"},
            New ZoomItem With {.Code = "B2", .Name = "Beta"},
            New ZoomItem With {.Code = "C3", .Name = "Gama"}}
        Dim view As New ZoomView
        ' The callback gets the index of the chosen row.
        view.Show(items, Sub(i) chosen.Add(i))
        Return view
    End Function

    <Fact>
    Public Sub ZoomListsTheItemsAndHandsOnTheChosenRow()
        Dim chosen As New List(Of Integer)
        Dim view = ShowZoom(chosen)
        Dim uid = view.UniqueID
        Try
            Dim form = Client.Forms.Item(uid)
            Assert.Equal("Lista de Escolha", form.Title)
            Dim table = form.DataSources.DataTables.Item("zoom")
            Dim grid = CType(form.Items.Item("grid").Specific, Grid)
            Assert.Same(table, grid.DataTable)
            ' The table named zoom backs the grid, with columns in ControlMap order and then
            ' #AUX#.
            Assert.Equal({"Name", "Code", "#AUX#"}, table.Columns.Cast(Of DataColumn).Select(Function(c) c.Name).ToArray)
            Assert.Equal({"Alfa", "Beta", "Gama"}, Enumerable.Range(0, table.Rows.Count).Select(Function(r) table.GetValue("Name", r)).ToArray)
            Assert.Equal("Código", grid.Columns.Item("Code").TitleObject.Caption)

            ' Selecting row 1 and pressing btnSel hands on 1; the form stays open, so
            ' double-clicking row 2 then hands on 2.
            Person.SelectRows(uid, "grid", 1)
            Person.Click(uid, "btnSel")
            Person.DoubleClickRow(uid, "grid", 2)
            Assert.Equal({1, 2}, chosen)
        Finally
            Person.Close(uid)
        End Try
    End Sub

    <Fact>
    Public Sub ZoomSaysWhenNoRowIsSelectedAndCancelCloses()
        Dim chosen As New List(Of Integer)
        Dim view = ShowZoom(chosen)
        Dim uid = view.UniqueID
        ' With nothing selected, btnSel shows a message box and calls nothing.
        Person.Click(uid, "btnSel")
        Assert.Equal("Nenhuma linha foi selecionada.", Person.MessageBoxes.Last)
        Assert.Empty(chosen)

        ' Cancel closes the form and clears SBOForm.
        Person.Click(uid, "btnCancel")
        Assert.Throws(Of Runtime.InteropServices.COMException)(Function() Client.Forms.Item(uid))
        Assert.Null(view.SBOForm)
    End Sub
End Class
