''' <summary>
''' The client the library connected to, as the tests look at it.
''' </summary>
Friend Module ClientAccess
    Friend ReadOnly Property Client As SAPbouiCOM.Application
        Get
            Return ApplicationAdapter.GetApplication()
        End Get
    End Property
End Module
