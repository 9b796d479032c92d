' Contract for a view that displays a block of text.
Namespace MVVM.Views
	Public Interface ITextViewerView
		Sub Show(text As String)
	End Interface
End Namespace
