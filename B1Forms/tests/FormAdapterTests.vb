Imports B1.Forms.Adapters
Imports SAPbouiCOM

''' <summary>
''' A screen designed the way an add-on designs one: one control of each kind on a FormAdapter.
''' </summary>
Public Class CustomerForm
    Inherits FormAdapter

    ''' <summary>
    ''' Each control's Name becomes its item id on the client form; the assertions look items up by
    ''' these names.
    ''' </summary>
    Friend txtCustomerCode As New EditTextAdapter With {.Name = "txtCustomerCode"}
    ''' <summary>
    ''' QuebraAutomaticaLinha turns the edit text into an extended edit (it_EXTEDIT) instead of a
    ''' plain one.
    ''' </summary>
    Friend txtNotes As New EditTextAdapter With {.Name = "txtNotes", .QuebraAutomaticaLinha = True}
    Friend cbGroup As New ComboBoxAdapter With {.Name = "cbGroup"}
    Friend btnSave As New ButtonAdapter With {.Name = "btnSave", .Caption = "Salvar"}
    Friend chkActive As New CheckBoxAdapter With {.Name = "chkActive", .Caption = "Ativo"}
    Friend lblCode As New StaticTextAdapter With {.Name = "lblCode", .Caption = "Código"}
    Friend grdLines As New GridAdapter With {.Name = "grdLines"}

    Public Sub New()
        MyBase.New()
        txtCustomerCode.Location = New Drawing.Point(100, 10)
        txtCustomerCode.Size = New Drawing.Size(120, 14)
        txtNotes.Location = New Drawing.Point(100, 30)
        cbGroup.Location = New Drawing.Point(100, 50)
        btnSave.Location = New Drawing.Point(10, 360)
        chkActive.Location = New Drawing.Point(100, 70)
        lblCode.Location = New Drawing.Point(10, 10)
        grdLines.Location = New Drawing.Point(10, 100)
        grdLines.Size = New Drawing.Size(580, 240)
        Controls.AddRange(New Control() {txtCustomerCode, txtNotes, cbGroup, btnSave, chkActive, lblCode, grdLines})
        Name = "CustomerForm"
        Title = "Clientes"
        Size = New Drawing.Size(600, 400)
        ' LocationCenter centres the form on the desktop, and the expected top leaves 130 out of
        ' the desktop height.
        LocationCenter = True
        [WithEvents] = True
    End Sub
End Class

Public Class FormAdapterTests

    <Fact>
    Public Sub ShowBuildsTheDesignedFormOnTheClient()
        ' Cacheable off makes the form build from this designer instead of from a layout another
        ' test cached under the same name.
        Dim view As New CustomerForm With {.Cacheable = False}
        ' The adapters differ in type, so they are held as Object and FromPane and ToPane are set
        ' late bound.
        Dim paned As Object() = {view.txtNotes, view.cbGroup, view.btnSave, view.lblCode, view.grdLines}
        For Each c In paned
            c.FromPane = 1
            c.ToPane = 2
        Next
        view.Show()
        Try
            Dim form = Client.Forms.Item(view.UniqueID)
            Assert.Equal("CustomerForm", form.TypeEx)
            Assert.Equal("Clientes", form.Title)
            Assert.Equal(600, form.Width)
            ' The client form is 26 higher than the designed 400.
            Assert.Equal(426, form.Height)
            Assert.Equal(CInt((Client.Desktop.Width - 600) / 2), form.Left)
            ' Worked example: on a 1920 x 1080 desktop, left is (1920 - 600) / 2 = 660 and top is
            ' (1080 - 130 - 400) / 2 = 275.
            Assert.Equal(CInt((Client.Desktop.Height - 130 - 400) / 2), form.Top)
            ' The form gets a hidden item "1" that serves as its default button.
            Assert.Equal("1", form.DefButton)
            Assert.False(form.Items.Item("1").Visible)

            Dim expected = {("txtCustomerCode", BoFormItemTypes.it_EDIT), ("txtNotes", BoFormItemTypes.it_EXTEDIT),
                            ("cbGroup", BoFormItemTypes.it_COMBO_BOX), ("btnSave", BoFormItemTypes.it_BUTTON),
                            ("chkActive", BoFormItemTypes.it_CHECK_BOX), ("lblCode", BoFormItemTypes.it_STATIC),
                            ("grdLines", BoFormItemTypes.it_GRID)}
            For Each e In expected
                Assert.Equal(e.Item2, form.Items.Item(e.Item1).Type)
            Next
            Dim code = form.Items.Item("txtCustomerCode")
            ' The designer's Location is x,y while the expected array starts with top: Location
            ' 100,10 gives top 10 and left 100.
            Assert.Equal({10, 100, 120, 14}, {code.Top, code.Left, code.Width, code.Height})
            Assert.Equal({100, 10, 580, 240}, {form.Items.Item("grdLines").Top, form.Items.Item("grdLines").Left, form.Items.Item("grdLines").Width, form.Items.Item("grdLines").Height})
            Assert.Equal("Salvar", CType(form.Items.Item("btnSave").Specific, IButton).Caption)
            Assert.Equal("Código", CType(form.Items.Item("lblCode").Specific, IStaticText).Caption)
            Assert.Equal("Ativo", CType(form.Items.Item("chkActive").Specific, ICheckBox).Caption)
            For Each c In paned
                Assert.Equal({1, 2}, {form.Items.Item(c.Name).FromPane, form.Items.Item(c.Name).ToPane})
            Next

            ' Edits and combos hold their values in user data sources "DS" + name cut to 10.
            view.cbGroup.SBOComboBox.ValidValues.Add("A", "Atacado")
            Person.Type(view.UniqueID, "txtCustomerCode", "C001")
            Person.Type(view.UniqueID, "txtNotes", "Nota")
            Person.Choose(view.UniqueID, "cbGroup", "Atacado")
            Dim sources = form.DataSources.UserDataSources
            ' Worked example: "DS" + "txtCustomerCode" cut to 10 characters gives "DStxtCusto".
            ' "DStxtNotes" is exactly 10 characters and stays whole.
            Assert.Equal("C001", sources.Item("DStxtCusto").Value)
            Assert.Equal("Nota", sources.Item("DStxtNotes").Value)
            ' The combo's source holds the chosen value "A", not its description.
            Assert.Equal("A", sources.Item("DScbGroup").Value)
        Finally
            ' Closing in Finally means a failed assertion still leaves no form open for later
            ' tests.
            Person.Close(view.UniqueID)
        End Try
    End Sub

    <Fact>
    Public Sub ShowAgainSelectsTheOpenFormAndThrows()
        ' A second instance of the same class opens beside the first under its own UniqueID. Only
        ' showing the same instance again is refused.
        Dim view As New CustomerForm With {.Cacheable = False}
        Dim other As New CustomerForm With {.Cacheable = False}
        view.Show()
        Dim uid = view.UniqueID
        Try
            other.Show()
            Assert.Equal(other.UniqueID, Client.Forms.ActiveForm.UniqueID)
            ' The refused Show also brings the already open form back to the front, as the
            ' active-form check after it confirms.
            Dim ex = Assert.Throws(Of Exception)(Sub() view.Show())
            Assert.Equal("Formulário 'Clientes' já aberto.", ex.Message)
            Assert.Equal(uid, Client.Forms.ActiveForm.UniqueID)
        Finally
            Person.Close(uid)
            Person.Close(other.UniqueID)
        End Try
    End Sub

    <Fact>
    Public Sub ARefusedOrFailedShowLeavesTheCountAndTheOpenFormAsTheyWere()
        Dim view As New CustomerForm With {.Cacheable = False}
        view.Show()
        Dim count = ApplicationAdapter.FormCount
        ' A Show refused because the form is already open must not count it a second time.
        Assert.Throws(Of Exception)(Sub() view.Show())
        Assert.Equal(count, ApplicationAdapter.FormCount)
        ' A form that fails while it is built was never counted either.
        Dim broken As New CustomerForm With {.Cacheable = False}
        ' A data source id the form lacks makes the build fail partway. The half-built form is
        ' left as the active form, which the next call closes.
        broken.txtCustomerCode.DataSourceUID = "UDNone"
        Assert.ThrowsAny(Of Exception)(Sub() broken.Show())
        Person.Close(Client.Forms.ActiveForm.UniqueID)
        Assert.Equal(count, ApplicationAdapter.FormCount)
        ' Neither the refused Show nor the failed build detaches the first adapter from its form.
        Assert.NotNull(view.SBOForm)
        ' The adapter still hears its form: closing it disposes the adapter once.
        Person.Close(view.UniqueID)
        Assert.Null(view.SBOForm)
        ' FormCount drops by exactly one, so the adapter was disposed once, when its own form
        ' closed.
        Assert.Equal(count - 1, ApplicationAdapter.FormCount)
    End Sub

    <Fact>
    Public Sub ACachedFormIsRebuiltFromItsLayout()
        ' Cacheable keeps its default here, and the form's layout is then found in the cache under
        ' its Name and namespace.
        Dim first As New CustomerForm
        first.Show()
        Dim firstXml = first.SBOForm.GetAsXML()
        Person.Close(first.UniqueID)
        Assert.NotNull(ApplicationAdapter.GetFormFromCache("CustomerForm", GetType(CustomerForm).Namespace))

        ' A designer value changed after caching doesn't reach the form: the layout comes from the cache.
        Dim second As New CustomerForm With {.Title = "Outro título"}
        second.Show()
        Try
            Dim form = Client.Forms.Item(second.UniqueID)
            ' Each Show takes a new number for the UniqueID, so the first XML is compared with its
            ' id replaced by the second one.
            Assert.Equal(firstXml.Replace(first.UniqueID, second.UniqueID), form.GetAsXML())
            Assert.Equal("Clientes", form.Title)
            ' The rebuilt form's items are bound to the adapters again, so values and events work
            ' as they do on a designed form.
            Assert.Same(form.Items.Item("txtCustomerCode"), second.txtCustomerCode.SBOItem)
            Person.Type(second.UniqueID, "txtCustomerCode", "C002")
            Assert.Equal("C002", form.DataSources.UserDataSources.Item("DStxtCusto").Value)
        Finally
            Person.Close(second.UniqueID)
        End Try
    End Sub

    <Fact>
    Public Sub TheCacheKeepsOnlyTheRunningVersionsLayoutPerNameAndNamespace()
        ' The cache replaces an entry by Name and namespace alone, but finds one only for the
        ' running assembly version. This entry is stored, is not found, and is replaced by the
        ' next add.
        ApplicationAdapter.AddFormToCache(New ApplicationAdapter.FormCacheItem With {.Name = "Old", .Namespace = "N", .Version = "0.0.0.1", .Xml = "<form/>"})
        Assert.Null(ApplicationAdapter.GetFormFromCache("Old", "N"))
        ApplicationAdapter.AddFormToCache(New ApplicationAdapter.FormCacheItem With {.Name = "Old", .Namespace = "N", .Version = My.Application.Info.Version.ToString, .Xml = "<new/>"})
        Assert.Equal("<new/>", ApplicationAdapter.GetFormFromCache("Old", "N").Xml)
        ' A matching name under another namespace is not a match.
        Assert.Null(ApplicationAdapter.GetFormFromCache("Old", "M"))
    End Sub

    <Fact>
    Public Sub ClosingTheFormDisposesTheAdapterAndItsControls()
        Dim view As New CustomerForm With {.Cacheable = False}
        view.Show()
        Dim count = ApplicationAdapter.FormCount
        Person.Close(view.UniqueID)
        ' Forms.Item throws a COMException for a UniqueID that is no longer open.
        Assert.Throws(Of Runtime.InteropServices.COMException)(Function() Client.Forms.Item(view.UniqueID))
        Assert.Null(view.SBOForm)
        ' The form's unload disposes every adapter registered for it, so each control drops its
        ' item as well.
        Assert.Null(view.txtCustomerCode.SBOItem)
        Assert.Null(view.grdLines.SBOItem)
        Assert.Equal(count - 1, ApplicationAdapter.FormCount)
    End Sub

    <Fact>
    Public Sub ClosingTheLastFormEndsTheMessageLoopWhenAsked()
        Dim view As New CustomerForm With {.Cacheable = False}
        Dim timedOut = False
        Dim countBefore = ApplicationAdapter.FormCount
        ' With this flag set, disposing the last counted form ends the message loop.
        ApplicationAdapter.ExitApplicationAllFormsClosed = True
        Try
            ' Only this form counts: forms that other tests left counted stay out of it.
            ApplicationAdapter.FormCount = 0
            view.Show()
            ' These Windows Forms timers tick only while Application.Run pumps messages. closer
            ' shuts the form after 50 ms; guard ends the loop after 5 seconds, so a loop that
            ' never ends fails the test instead of hanging it.
            Using closer As New Timer With {.Interval = 50}, guard As New Timer With {.Interval = 5000}
                AddHandler closer.Tick, Sub()
                                            closer.Stop()
                                            Person.Close(view.UniqueID)
                                        End Sub
                AddHandler guard.Tick, Sub()
                                           timedOut = True
                                           System.Windows.Forms.Application.ExitThread()
                                       End Sub
                closer.Start()
                guard.Start()
                ' Returns only once the loop ends, either from the library when FormCount reaches
                ' 0 or from the guard.
                System.Windows.Forms.Application.Run()
            End Using
            Assert.Equal(0, ApplicationAdapter.FormCount)
        Finally
            ApplicationAdapter.ExitApplicationAllFormsClosed = False
            ' Restoring the flag and the count keeps later tests from ending the loop or reading a
            ' wrong count.
            ApplicationAdapter.FormCount = countBefore
        End Try
        ' A timeout means the library never ended the loop when the form closed.
        Assert.False(timedOut)
    End Sub
End Class
