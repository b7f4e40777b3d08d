' Routes application-level events to the main form: arguments from a later launch reach the
' running instance, and uncaught exceptions are logged and shown.
Imports Microsoft.VisualBasic.ApplicationServices
Imports GCA5Engine
Namespace My

Partial Friend Class MyApplication

    Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
        ' Each argument is handed over separately, in command-line order.
        For Each s In e.CommandLine
            frmmain.HandleCommandLineItem(s)
        Next

    End Sub

    Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        Dim ExceptionMsg As String
        ExceptionMsg = "Unhandled Exception Occurred: " & e.Exception.Message & vbCrLf & _
                 "Stack Trace: " & vbCrLf & e.Exception.StackTrace
        ' The same text goes to the log at high priority, then to a message box.
        frmMain.LogPrint(ExceptionMsg, Priority.High)
        MsgBox(ExceptionMsg)
    End Sub
End Class
End Namespace
