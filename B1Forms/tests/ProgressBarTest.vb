Imports B1.Forms.Adapters
Imports SAPbouiCOM

''' <summary>
''' A form that runs a long job and reports its progress, shown with events as an add-on shows it.
''' </summary>
Public Class ProgressOwnerForm
    Inherits FormAdapter
    Public Sub New()
        MyBase.New()
        Name = "ProgressOwnerForm"
        Title = "Geração de passos"
        Size = New Drawing.Size(300, 200)
        [WithEvents] = True
    End Sub
End Class

Public Class ProgressBarTest
    <Fact>
    Public Sub ShowsReusesAndClosesTheProgressWindow()
        Dim owner As New ProgressOwnerForm
        owner.Show()
        ' Counted before any progress window opens, so the last check shows that closing it leaves
        ' no extra form behind.
        Dim count = ApplicationAdapter.FormCount
        owner.SetProgressBarMsg("Passo 30", 30, 60)
        Dim progress = Client.Forms.ActiveForm
        Assert.Equal("ProgressBar", progress.TypeEx)
        ' The first call opens the window as the active form; at 30 of 60 steps the picture is 246
        ' wide, half of the 493 it reaches at 60 of 60 with the half dropped.
        Assert.Equal(506, progress.Width)
        Assert.Equal("Passo 30", CType(progress.Items.Item("lblCapt").Specific, IStaticText).Caption)
        Assert.Equal(246, progress.Items.Item("Picture").Width)
        Assert.True(IO.File.Exists(CType(progress.Items.Item("Picture").Specific, PictureBox).Picture))

        owner.SetProgressBarMsg("Passo 60", 60, 60)
        ' A later call reuses the same form rather than opening another.
        Assert.Same(progress, Client.Forms.ActiveForm)
        Assert.Equal(493, progress.Items.Item("Picture").Width)

        owner.CloseProgressBar()
        ' Once closed, the client no longer finds the window by its id.
        Assert.ThrowsAny(Of Exception)(Function() Client.Forms.Item(progress.UniqueID))
        Assert.Equal(count, ApplicationAdapter.FormCount)
        Client.Forms.Item(owner.UniqueID).Close()
    End Sub

    <Fact>
    Public Sub OpensANewWindowAfterAPersonClosedIt()
        Dim owner As New ProgressOwnerForm
        owner.Show()
        owner.SetProgressBarMsg("Passo 1", 1, 10)
        Dim closed = Client.Forms.ActiveForm.UniqueID
        ' The window is closed from outside, so the next call must notice this and open a fresh
        ' one under a new id.
        Person.Close(closed)

        owner.SetProgressBarMsg("Passo 2", 2, 10)
        Dim progress = Client.Forms.ActiveForm
        Assert.Equal("ProgressBar", progress.TypeEx)
        Assert.NotEqual(closed, progress.UniqueID)
        Assert.Equal("Passo 2", CType(progress.Items.Item("lblCapt").Specific, IStaticText).Caption)
        owner.CloseProgressBar()
        Client.Forms.Item(owner.UniqueID).Close()
    End Sub

    <Fact>
    Public Sub ShowsTheCountersOnTheStatusBarWhenTheWindowCannotOpen()
        Dim owner As New ProgressOwnerForm
        owner.Show()
        ' The client already holds a form under the id the window is about to take (the next
        ' number after this one).
        Dim taken = ApplicationAdapter.CreateUniqueIDForm("ProgressBar")
        Dim fcp As FormCreationParams = Client.CreateObject(BoCreatableObjectType.cot_FormCreationParams)
        ' For example, if taken is ProgressBar_4, this form takes ProgressBar_5.
        fcp.UniqueID = "ProgressBar_" & (CInt(taken.Split("_"c)(1)) + 1)
        Dim other = Client.Forms.AddEx(fcp)

        owner.SetProgressBarMsg("Passo 3", 3, 10)
        ' With that id already held, no window opens; the step and total go to the status bar
        ' instead, and the other form stays active.
        Assert.EndsWith(" 3 de 10 ", Person.StatusBar)
        Assert.Same(other, Client.Forms.ActiveForm)
        other.Close()
        Client.Forms.Item(owner.UniqueID).Close()
    End Sub
End Class
