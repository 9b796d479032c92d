' Selection dialog. Show opens the form, fills the grid from the given list under the name "zoom",
' stores the callback and wires the events. Choosing a row, either with the select button or by
' double-clicking the grid, passes the first selected row index to the callback. The dialog stays
' open here unless the callback closes it. Cancel closes the form, and unload disposes the
' adapter.
Imports B1.Forms.Adapters

Namespace MVVM.Views
    Public Class ZoomView
        Inherits B1.Forms.Adapters.FormAdapter
        Implements IZoom

        ''' <summary>
        ''' Callback that receives the chosen grid row index. If it is Nothing, selecting does
        ''' nothing.
        ''' </summary>
        Private _selectedIndexHandler As Action(Of Integer)

        Public Sub New()
            MyBase.New
            Me.InitializeComponent()
        End Sub

        Public Overloads Sub Show(items As System.Collections.IList, selectedIndexHandler As Action(Of Integer)) Implements IZoom.Show
            Try
                Show()
                SBOForm.Freeze(True)
                SBOApplication.StatusBar.SetText("Abrindo formulário. Aguarde...", SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Warning)
                grid.Fill("zoom", items)
                SBOApplication.StatusBar.SetText("", SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_None)

                ' Stored before the handlers are attached, so any select event already sees the
                ' callback.
                _selectedIndexHandler = selectedIndexHandler

                SetupHandlers()
            Catch ex As Exception
                Console.Write(ex.Message)
                SBOApplication.StatusBar.SetText(ex.Message, SAPbouiCOM.BoMessageTime.bmt_Short, SAPbouiCOM.BoStatusBarMessageType.smt_Error)
            Finally
                SBOForm?.Freeze(False)
            End Try
        End Sub

        Private Sub SetupHandlers()
            AddHandler btnSel.et_CLICK, AddressOf ButtonSelectItem
            AddHandler btnCancel.et_CLICK, AddressOf FormClose
            AddHandler grid.et_DOUBLE_CLICK, AddressOf GridDoubleClick
            AddHandler et_FORM_UNLOAD, AddressOf Unload
        End Sub

        Private Sub GridDoubleClick(FormUID As String, ByRef pval As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)
            ' Reacts only to completed double-clicks on this form's grid.
            If FormUID = SBOForm.UniqueID AndAlso pval.ActionSuccess AndAlso pval.EventType = SAPbouiCOM.BoEventTypes.et_DOUBLE_CLICK AndAlso pval.ItemUID = grid.Name Then
                SelectItem(FormUID, pval, BubbleEvent)
            End If

        End Sub

        Private Sub SelectItem(FormUID As String, ByRef pval As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)
            Try
                If pval.ActionSuccess Then
                    ' Double-clicks reporting a negative row are ignored.
                    If Not pval.Row < 0 Then
                        _selectedIndexHandler?.Invoke(GetSelectedRow)

                    End If
                End If
            Catch ex As Exception
                ' Errors, including "no row selected", are shown in a modal message box instead of
                ' propagating.
                SBOApplication.MessageBox(ex.Message)
            End Try
        End Sub

        Private Function GetSelectedRow() As Integer
            Dim selectedCount = grid?.SBOGrid?.Rows?.SelectedRows?.Count

            ' selectedCount is a nullable Integer that is Nothing when any link in the grid chain
            ' is missing. Both Nothing and zero raise the no-selection error.
            If selectedCount Is Nothing OrElse selectedCount = 0 Then
                Throw New Exception("Nenhuma linha foi selecionada.")
            End If
            ' ot_RowOrder returns the lowest-numbered selected row. With rows 4 and 2 selected,
            ' the result is 2.
            Return grid.SBOGrid.Rows.SelectedRows.Item(0, SAPbouiCOM.BoOrderType.ot_RowOrder)

        End Function

        Private Sub ButtonSelectItem(FormUID As String, ByRef pval As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)
            Try

                ' Unlike the double-click path, this makes no row check; GetSelectedRow alone
                ' decides.
                If pval.ActionSuccess Then
                    _selectedIndexHandler?.Invoke(GetSelectedRow)
                End If
            Catch ex As Exception
                SBOApplication.MessageBox(ex.Message)
            End Try
        End Sub


        Private Sub FormClose(FormUID As String, ByRef pval As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)
            If pval.ActionSuccess Then
                SBOForm.Close()
            End If
        End Sub


        Public Sub Unload(formUID As String, ByRef pval As SAPbouiCOM.ItemEvent, ByRef bubbleEvent As Boolean)
            ' Disposes in the before-action phase, while the form still exists.
            If pval.BeforeAction Then
                Me.Dispose()
            End If
        End Sub

    End Class

End Namespace
