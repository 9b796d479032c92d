Namespace Adapters
Partial Class FormAdapter
    Inherits System.Windows.Forms.UserControl

    Private WithEvents _SBOApplicationWithEvents As SAPbouiCOM.Application

End Class
End Namespace
