' Stands in for Interop.Shell32, the COM interop of the Windows shell (shell32.dll) that frmTradeNetUpdates imports.
' The program calls none of its members; the namespace is here because the net48 System.dll holds a Friend
' namespace Interop, which makes that Imports an error rather than an unresolved-Imports warning.
Namespace Interop.Shell32
    Public Class Shell
    End Class
End Namespace
