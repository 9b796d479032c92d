' A view model is set up with a form and arguments, switches between add, update and search modes,
' binds data, and saves or removes records. It is disposable.
Imports B1.Forms.Adapters

Namespace MVVM.ViewModels
    Public Interface IViewModel
        Inherits IDisposable
        Sub Setup(view As B1.Forms.Adapters.FormAdapter, ParamArray args() As Object)
        Sub SetupAdd()
        Sub SetupUpdate()
        Sub SetupSearch()
        Sub InitBase()
        Sub AddBindings()
        Sub SaveChanges()
        Sub Remove()
    End Interface
End Namespace
