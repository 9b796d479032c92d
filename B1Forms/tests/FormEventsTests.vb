''' <summary>A form with events on, of its own form type (the Name), holding one check box.</summary>
Public Class EventsForm
    Inherits FormAdapter
    ''' <summary>
    ''' Kept as a field so tests can read the box's state after clicks.
    ''' </summary>
    Friend chk As CheckBoxAdapter
    ''' <summary>
    ''' The name also serves as the form type, so two forms built with one name share a type.
    ''' </summary>
    Public Sub New(formName As String, Optional isModal As Boolean = False)
        MyBase.New()
        chk = New CheckBoxAdapter With {.Name = "chk"}
        Controls.Add(chk)
        Name = formName
        Title = formName
        Size = New Size(300, 200)
        [WithEvents] = True
        Modal = isModal
    End Sub
End Class

Public Class FormEventsTests
    Private ReadOnly App As SAPbouiCOM.Application = ApplicationAdapter.GetApplication()

    <Fact>
    Public Sub FormEventsReachOnlyTheirOwnForm()
        ' Both forms share one form type, so only each form's own UniqueID can keep b's events
        ' away from a's handlers.
        Dim a As New EventsForm("FormEvents"), b As New EventsForm("FormEvents")
        Dim seen As New List(Of String)
        ' Reflection attaches the same handler to every adapter event whose name starts with
        ' et_FORM_.
        Dim formEvents = GetType(FormAdapter).GetEvents().Where(Function(e) e.Name.StartsWith("et_FORM_")).ToList()
        For Each ev In formEvents
            ev.AddEventHandler(a, New ApplicationAdapter.SBOItemEvent(
                Sub(uid As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef bubble As Boolean)
                    ' Only the before pass is logged, so each event counts once.
                    If pVal.BeforeAction Then seen.Add(ev.Name)
                End Sub))
        Next
        a.Show()
        b.Show()
        ' Unload is not raised by hand; it comes from closing the form.
        Dim raised = formEvents.Select(Function(e) e.Name).Where(Function(n) n <> "et_FORM_UNLOAD").ToList()
        For Each name In raised
            Dim type = DirectCast([Enum].Parse(GetType(SAPbouiCOM.BoEventTypes), name), SAPbouiCOM.BoEventTypes)
            ' b gets each event before a does, so any of b's events reaching a's handlers would
            ' add extra entries.
            SAPbouiCOM.Person.FormEvent(b.UniqueID, type)
            SAPbouiCOM.Person.FormEvent(a.UniqueID, type)
        Next
        b.SBOForm.Close()
        a.SBOForm.Close()
        Assert.Equal(12, formEvents.Count)
        ' b's close adds nothing. a's close brings et_FORM_CLOSE and then et_FORM_UNLOAD, last.
        Assert.Equal(raised.Concat({"et_FORM_CLOSE", "et_FORM_UNLOAD"}), seen)
    End Sub

    <Fact>
    Public Sub FilterHoldsBackOtherFormTypesUntilDispose()
        ' Created directly on the client with its own form type, so no adapter asks for a filter
        ' that includes it.
        Dim fcp As SAPbouiCOM.FormCreationParams = App.CreateObject(SAPbouiCOM.BoCreatableObjectType.cot_FormCreationParams)
        fcp.UniqueID = "Plain_1"
        fcp.FormType = "Plain"
        Dim plain = App.Forms.AddEx(fcp)
        Dim seen = 0
        Dim count As SAPbouiCOM.ItemEventHandler = Sub(uid As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef bubble As Boolean)
                                                       If uid = plain.UniqueID Then seen += 1
                                                   End Sub
        AddHandler App.ItemEvent, count
        Dim a As New EventsForm("FilterForm")
        ' While a is shown, the client's filter holds only its form types, so events for Plain
        ' reach no ItemEvent handler.
        a.Show()
        SAPbouiCOM.Person.FormEvent(plain.UniqueID, SAPbouiCOM.BoEventTypes.et_FORM_ACTIVATE)
        Dim whileFiltered = seen
        ' Closing a removes its form type from each filter, and an event type left with no form
        ' type loses its filter. After that, Plain's events pass again.
        a.SBOForm.Close()
        SAPbouiCOM.Person.FormEvent(plain.UniqueID, SAPbouiCOM.BoEventTypes.et_FORM_ACTIVATE)
        RemoveHandler App.ItemEvent, count
        plain.Close()
        Assert.True(a.IsDisposed)
        Assert.Equal(0, whileFiltered)
        ' Everything counted came after the filter was lifted, since whileFiltered is 0.
        Assert.Equal(2, seen)
    End Sub

    <Fact>
    Public Sub HandlerExceptionIsShownByTheClient()
        Dim a As New EventsForm("ThrowingForm")
        ' The exception must not escape the event; its message is expected to appear in the
        ' client's message box.
        AddHandler a.et_FORM_ACTIVATE, Sub(uid As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef bubble As Boolean)
                                           Throw New InvalidOperationException("handler failed")
                                       End Sub
        a.Show()
        SAPbouiCOM.Person.FormEvent(a.UniqueID, SAPbouiCOM.BoEventTypes.et_FORM_ACTIVATE)
        a.SBOForm.Close()
        Assert.Equal("handler failed", SAPbouiCOM.Person.MessageBoxes.Last())
    End Sub

    <Fact>
    Public Sub ModalFormCancelsOtherFormsItemEventsAndEveryMenu()
        ' The modal form is shown last and must stay in front.
        Dim other As New EventsForm("ModalOther"), modal As New EventsForm("ModalForm", True)
        other.Show()
        modal.Show()
        ' Selecting the other form and clicking its check box must be refused: the modal form
        ' stays active and the box stays unchecked.
        other.SBOForm.Select()
        SAPbouiCOM.Person.Click(other.UniqueID, "chk")
        Dim front = App.Forms.ActiveForm.UniqueID
        Dim checkedAfterClick = other.chk.Checked
        Dim menus As New List(Of String)
        ' Records each pass together with the BubbleEvent value it receives.
        Dim log As SAPbouiCOM.MenuEventHandler = Sub(ByRef pVal As SAPbouiCOM.MenuEvent, ByRef bubble As Boolean) menus.Add(pVal.BeforeAction & ":" & bubble)
        AddHandler App.MenuEvent, log
        SAPbouiCOM.Person.ChooseMenu("1281")
        RemoveHandler App.MenuEvent, log
        modal.SBOForm.Close()
        other.SBOForm.Close()
        Assert.Equal(modal.UniqueID, front)
        Assert.False(checkedAfterClick)
        ' There is a single entry: the before pass arrives already cancelled, and no after pass
        ' follows while the modal form is open.
        Assert.Equal({"True:False"}, menus)
    End Sub

    <Fact>
    Public Sub KnowledgeBaseButtonOpensTheFormsPage()
        Dim saved = ApplicationAdapter.KnowledgeBaseBaseURL
        ApplicationAdapter.KnowledgeBaseBaseURL = "http://kb.example"
        ' The button appears only when both the base address and KnowledgeBaseUID are set.
        Dim a As New EventsForm("KnowledgeBaseForm") With {.KnowledgeBaseUID = "42"}
        Dim urls As New List(Of String)
        ' This event passes only the built address, not an item event.
        AddHandler a.et_KNOWLEDGE_BASE_OPEN, Sub(url) urls.Add(url)
        a.Show()
        Dim kb = a.SBOForm.Items.Item("btn$KB$")
        Dim layout = {kb.Left, kb.Top, kb.Width, kb.Height}
        Dim picture = DirectCast(kb.Specific, SAPbouiCOM.PictureBox).Picture
        SAPbouiCOM.Person.Click(a.UniqueID, "btn$KB$")
        a.SBOForm.Close()
        ApplicationAdapter.KnowledgeBaseBaseURL = saved
        ' On the 300-wide form the 20 x 20 button sits at left 262, top 3.
        Assert.Equal({262, 3, 20, 20}, layout)
        Assert.EndsWith("\KnowledgeBase.png", picture)
        ' The address is the base, then "/?KnowledgeBaseUID=", then the UID.
        Assert.Equal({"http://kb.example/?KnowledgeBaseUID=42"}, urls)
    End Sub

    <Theory>
    <InlineData(Nothing, "42")>
    <InlineData("http://kb.example", Nothing)>
    Public Sub NoKnowledgeBaseButtonWithoutBaseUrlAndUid(baseUrl As String, uid As String)
        Dim saved = ApplicationAdapter.KnowledgeBaseBaseURL
        ApplicationAdapter.KnowledgeBaseBaseURL = baseUrl
        ' Cacheable is off because both cases share one form name, and the second case must not
        ' reuse the first case's cached layout.
        Dim a As New EventsForm("NoKnowledgeBaseForm") With {.KnowledgeBaseUID = uid, .Cacheable = False}
        a.Show()
        ' Restored right after Show, because whether the button exists is decided while the form
        ' is built.
        ApplicationAdapter.KnowledgeBaseBaseURL = saved
        ' GetItem returns Nothing for a missing item instead of throwing.
        Dim kb = ApplicationAdapter.GetItem(a.SBOForm, "btn$KB$")
        a.SBOForm.Close()
        Assert.Null(kb)
    End Sub
End Class
