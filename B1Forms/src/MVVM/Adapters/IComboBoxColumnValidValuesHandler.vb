' Contract for objects that load valid values into a grid combo-box column.
Namespace MVVM.Adapters
    Public Interface IComboBoxColumnValidValuesHandler
        Sub AddTo(ByRef cbl As SAPbouiCOM.ComboBoxColumn)
    End Interface
End Namespace
