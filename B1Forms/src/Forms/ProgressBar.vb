' Shows a progress window inside the SAP Business One client. Show closes any modal form, displays
' the window, hooks application item events and adds the form type to the unload filter, then
' Initialize starts a half-second timer and adds an empty picture strip below the caption. SetMsg
' sets the caption and widens the strip in proportion to progress, while the timer refreshes an
' elapsed-time label. Before this form unloads, the item-event handler raises OnCloseEvent and
' undoes that setup.
Imports SAPbouiCOM
Imports System.Windows.Forms
Namespace Forms
Partial Public Class ProgressBar

    ''' <summary>
    ''' Set in Show so item events reach _SBOApplication_ItemEvent, and cleared on unload to stop
    ''' them.
    ''' </summary>
    Private WithEvents _SBOApplication As SAPbouiCOM.Application
    Private WithEvents _Timer As System.Windows.Forms.Timer
    Private _Picture As SAPbouiCOM.PictureBox
    Public Event OnCloseEvent()
    ''' <summary>
    ''' Width in form units of one percent of the bar, fixed once in Initialize.
    ''' </summary>
    Private _OnePercent As Decimal
    Private _StartTime As Date

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Initialize runs after the base Show, so SetMsg must not be called before this, because
    ''' _Picture is still Nothing until then.
    ''' </summary>
    Public Overloads Sub Show()
        Me.CloseActiveFormModal()
        MyBase.Show()
        Me._SBOApplication = SBOApplication
        ' Forms with WithEvents filter the unload to their own types, so this one adds its type.
        Adapters.ApplicationAdapter.SetEventFilterEx(BoEventTypes.et_FORM_UNLOAD, FormTypeEx)
        Me.Initialize()
    End Sub

    ''' <summary>
    ''' Closes the active form only when it is modal, and swallows any exception so the caller
    ''' always continues.
    ''' </summary>
    Private Sub CloseActiveFormModal()
        Try
            If SBOApplication.Forms.ActiveForm.Modal = True Then
                SBOApplication.Forms.ActiveForm.Close()
            End If
        Catch
        End Try
    End Sub

    Private Sub Initialize()
        Me.ConfigTimer()
        ' Thirteen units of the form width fall outside the bar's range; for example, a width of
        ' 413 gives 4 units per percent.
        Me._OnePercent = CDec((Me.SBOForm.Width - 13) / 100)
        'Cria PictureBox e PGBar
        Dim PictureItem As Item = SBOForm.Items.Add("Picture", BoFormItemTypes.it_PICTURE)
        PictureItem.Left = 5
        PictureItem.Width = 0
        PictureItem.Top = Me.lblCapt.Top + Me.lblCapt.Height + 5
        ' The strip spans from 5 units below the caption down to 15 units above the form's bottom
        ' edge.
        PictureItem.Height = SBOForm.Height - (Me.lblCapt.Top + Me.lblCapt.Height + 5 + 10 + 5)
        Me._Picture = PictureItem.Specific
        Me._Picture.Picture = String.Format("{0}\PGB.png", My.Application.Info.DirectoryPath)
    End Sub

    Private Sub ConfigTimer()
        Me._Timer = New System.Windows.Forms.Timer
        Me._Timer.Interval = 500
        Me._Timer.Enabled = True
        ' Elapsed time in the label is measured from this moment.
        _StartTime = DateTime.Now
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
        Try
            Dim ts As TimeSpan = Now.Subtract(Me._StartTime)
            ' Only the hour, minute and second parts are shown, each padded to two digits, so 1 h
            ' 5 min 9 s reads 01:05:09.
            Me.lblTime.Text = String.Format("Em execução. Tempo decorrido: {0}:{1}:{2}", _
                                           ts.Hours.ToString.PadLeft(2, "0"c), _
                                           ts.Minutes.ToString.PadLeft(2, "0"c), _
                                           ts.Seconds.ToString.PadLeft(2, "0"c))
            System.Windows.Forms.Application.DoEvents()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The caption is always replaced, but the bar moves only when both numbers are positive, so a
    ''' value of 0 leaves the previous width. Example: 25 of 50 gives 50 percent, and at 4 units per
    ''' percent the strip becomes 200 wide.
    ''' </summary>
    Public Sub SetMsg(ByVal Msg As String, Optional ByVal ProgressBarCurrentValue As Integer = 0, Optional ByVal MaxValue As Decimal = 100)
        Me.lblCapt.Text = Msg
        If ProgressBarCurrentValue > 0 AndAlso MaxValue > 0 Then
            Dim percent As Decimal = Decimal.Divide(ProgressBarCurrentValue * 100, MaxValue)
            Me._Picture.Item.Width = Convert.ToInt32(Decimal.Multiply(percent, Me._OnePercent))
        End If
    End Sub

    Private Sub _SBOApplication_ItemEvent(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles _SBOApplication.ItemEvent
        ' An event already on its way when the window was disposed is ignored.
        If IsDisposed Then Return
        If pVal.BeforeAction Then
            ' Raised before the unload, and only for this window's own form. The timer and this
            ' handler stop with the window, and the window is disposed, which uncounts it.
            If FormUID = SBOForm.UniqueID AndAlso pVal.EventType = SAPbouiCOM.BoEventTypes.et_FORM_UNLOAD Then
                RaiseEvent OnCloseEvent()
                Adapters.ApplicationAdapter.RemoveEventFilterEx(BoEventTypes.et_FORM_UNLOAD, FormTypeEx)
                Me._Timer.Dispose()
                Me._SBOApplication = Nothing
                Adapters.ApplicationAdapter.RegisterToRecycle(FormUID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Before each activation of this window, any active modal form is closed.
    ''' </summary>
    Private Sub ProgressBar_et_FORM_ACTIVATE(ByVal FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean) Handles Me.et_FORM_ACTIVATE
        If pVal.BeforeAction Then
            Me.CloseActiveFormModal()
        End If
    End Sub


End Class
End Namespace
