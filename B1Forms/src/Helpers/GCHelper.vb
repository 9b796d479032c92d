' Forces a full garbage collection, waits for finalizers, and then asks Windows to trim the
' process working set, using the 32- or 64-bit declaration to match the process.
Namespace Helpers
Public Class GCHelper
    Friend Declare Function SetProcessWorkingSetSize32 Lib "KERNEL32.DLL" Alias "SetProcessWorkingSetSize" (ByVal pProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Int32, ByVal dwMaximumWorkingSetSize As Int32) As Boolean

    Friend Declare Function SetProcessWorkingSetSize64 Lib "KERNEL32.DLL" Alias "SetProcessWorkingSetSize" (ByVal pProcess As IntPtr, ByVal dwMinimumWorkingSetSize As Int64, ByVal dwMaximumWorkingSetSize As Int64) As Boolean

    Public Shared Sub FlushMemory()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        If Environment.Is64BitProcess Then
            ' Passing -1 for both sizes asks Windows to remove as many pages as possible from the
            ' working set.
            SetProcessWorkingSetSize64(Process.GetCurrentProcess.Handle, -1, -1)
        Else
            SetProcessWorkingSetSize32(Process.GetCurrentProcess.Handle, -1, -1)
        End If
    End Sub
End Class
End Namespace
