''' <summary>
''' The add-on: connects with the connection string that the client passes as the first argument,
''' shows the second argument in a text viewer, writes the text that the client then holds in txt1
''' and closes the form.
''' </summary>
Module Main

    Function Main(args As String()) As Integer
        Try
            ApplicationAdapter.GetApplication()
            Dim view As New TextViewerView
            view.Show(If(args.Length > 1, args(1), String.Empty))
            Console.WriteLine(view.SBOForm.Items.Item("txt1").Specific.Value)
            view.SBOForm.Close()
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

End Module
