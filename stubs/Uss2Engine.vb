' Replacement for the maker's Renbenex.Uss2Engine library, which can't be had: the log, the one-at-a-time
' check, and stand-ins for the update server and the USS web service.
Namespace Uss2Engine
    Public Class clsUssInterface
        Public Shared Sub writeUssLogToFile(type As String, message As String)
            IO.File.AppendAllText(IO.Path.Combine(AppContext.BaseDirectory, "UssLog.txt"), $"{Now:s} {type} {message}{vbLf}")
        End Sub

        Public Shared Function isTriggerOpened() As Boolean
            Return Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1
        End Function

        Public Function wsUssCheckUpdateVersion(force As Boolean, trigger As String) As Boolean
            ' No update server stands in here, so the version is taken as current.
            Return True
        End Function

        Public Sub wsUssSendAgent(trigger As String)
            ' The USS web service is not rebuilt: the send is logged with the logged-in user.
            With Yetki2.mYetki.Login.stUser
                writeUssLogToFile("Info", $"wsUssSendAgent_{trigger} Sent as {.UserName} {.TCKimlikNo}")
            End With
        End Sub
    End Class
End Namespace
