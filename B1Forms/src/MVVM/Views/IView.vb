' A disposable form builds its controls and is shown with optional arguments. It handles save,
' remove and unload item events, each of which may cancel through BubbleEvent.
Namespace MVVM.Views
    Public Interface IView
        Inherits IDisposable
        Sub InitializeComponent()
        Sub Show()
        Sub Show(ParamArray args() As Object)
        Sub SaveChanges(FormUID As String, ByRef pval As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)
        Sub Remove(FormUID As String, ByRef pval As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)
        Sub Unload(FormUID As String, ByRef pval As SAPbouiCOM.ItemEvent, ByRef BubbleEvent As Boolean)

    End Interface

End Namespace
