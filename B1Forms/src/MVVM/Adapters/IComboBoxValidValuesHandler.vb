' Contract for objects that load valid values into a form combo box.
Namespace MVVM.Adapters
    Public Interface IComboBoxValidValuesHandler
        Sub AddTo(ByRef cbl As SAPbouiCOM.ComboBox)
    End Interface
End Namespace
