' Contract for a picker that lists items and reports the chosen row index.
Namespace MVVM.Views
    Public Interface IZoom
        Sub Show(items As System.Collections.IList, selectedIndexHandler As Action(Of Integer))

    End Interface
End Namespace
