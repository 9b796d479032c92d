' Read-only text form. Show opens the form and freezes it while the text is written into txt1,
' then wires the close button and the unload event. Closing the form raises unload, which disposes
' the adapter.
Imports B1.Forms.Adapters

Namespace MVVM.Views
	Public Class TextViewerView
		Inherits B1.Forms.Adapters.FormAdapter
		Implements ITextViewerView

		Public Sub New()
			MyBase.New
			Me.InitializeComponent()
		End Sub

        Public Overloads Sub Show(text As String) Implements ITextViewerView.Show
            Try

                Show()
                SBOForm.Freeze(True)
                SBOApplication.StatusBar.SetText("Abrindo formulário. Aguarde...", SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Warning)
                txt1.String = text
                SBOApplication.StatusBar.SetText("", SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_None)
                ' Handlers are attached only after the text loads, so if an earlier step throws,
                ' the close button stays unwired.
                SetupHandlers()
            Catch ex As Exception
                Console.Write(ex.Message)
                SBOApplication.StatusBar.SetText(ex.Message, SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Finally
                ' Unfreezing in Finally keeps a failure from leaving the form frozen. The
                ' null-conditional covers SBOForm being Nothing.
                SBOForm?.Freeze(False)
            End Try
        End Sub

        Private Sub SetupHandlers()
            AddHandler btnFechar.et_CLICK, AddressOf FormClose
            AddHandler et_FORM_UNLOAD, AddressOf Unload
        End Sub

        Private Sub FormClose(FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)
            If pVal.ActionSuccess Then
                SBOForm.Close()
            End If
        End Sub

        Public Sub Unload(FormUID As String, ByRef pVal As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)
            ' Disposes in the before-action phase, while the form still exists.
            If pVal.BeforeAction Then
                Me.Dispose()
            End If
        End Sub
    End Class

End Namespace
