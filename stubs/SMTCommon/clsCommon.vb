' Stand-in for the maker's shared library SMTCommon (not to be had): program-wide routines.

Public Class clsCommon
    ''' <summary>
    ''' Ends the program: closes its windows and message loop, or, with blnImmediate, the process
    ''' at once.
    ''' </summary>
    Public Shared Sub EndApp(ByVal blnImmediate As Boolean)
        If blnImmediate Then Environment.Exit(0)
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Path of the multi-site password change program (MSPWChange.exe beside this program), or ""
    ''' when it is not there.
    ''' </summary>
    Public Shared Function CheckForMSPWChange() As String
        Dim lstrPath As String = Path.Combine(Application.StartupPath, "MSPWChange.exe")
        Return If(File.Exists(lstrPath), lstrPath, "")
    End Function

    Public Shared Sub LaunchMSPWChange()
        Process.Start(gstrMSPWCPath)
    End Sub
End Class

''' <summary>Logs and shows exceptions that no handler of the program caught.</summary>
Public Class UnHandledErrorHandler
    Public Sub OnUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        ProcessUnhandledException(CType(e.ExceptionObject, Exception))
    End Sub

    Public Sub OnThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        ProcessUnhandledException(e.Exception)
    End Sub

    Public Sub ProcessUnhandledException(ByVal ex As Exception)
        ProcessException(ex, "UnHandledErrorHandler", If(ex.TargetSite Is Nothing, "", ex.TargetSite.Name), True, "Unhandled exception")
    End Sub
End Class
