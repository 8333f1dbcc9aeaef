Imports MySqlConnector
Imports Xunit

Public Class TriggerTests
    Const Db = "Server=localhost;User ID=USBS;Password=usbs"

    Private Shared Function Run(db As String, ParamArray args() As String) As String
        Dim log = IO.Path.Combine(AppContext.BaseDirectory, "UssLog.txt")
        IO.File.Delete(log)
        Dim p As New ProcessStartInfo(IO.Path.Combine(AppContext.BaseDirectory, "RenbenexUss2Trigger"), args)
        p.Environment("USS_DB") = db
        Process.Start(p).WaitForExit()
        Return IO.File.ReadAllText(log)
    End Function

    <Fact>
    Public Sub NamedTriggerLogsInAndSends()
        Dim log = Run(Db, "a01")
        Assert.Contains("UssTriggerMain_a01 Started", log)
        Assert.Contains("setLoginInfo Finished", log)
        Assert.Contains("wsUssSendAgent_a01 Sent as F.USBS 10000000146", log)
        Assert.EndsWith("UssTriggerMain_a01 Finished" & vbLf, log)
        Assert.DoesNotContain("Error !", log)
    End Sub
End Class
