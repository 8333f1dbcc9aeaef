Imports MySqlConnector
Imports Xunit

Public Class TriggerTests
    ''' <summary>
    ''' Later statements qualify tables with the USBSADM schema because no database is named here.
    ''' </summary>
    Const Db = "Server=localhost;User ID=USBS;Password=usbs"

    ''' <summary>
    ''' Each run starts from a missing log, so the returned text comes only from this trigger
    ''' process; File.Delete does not throw when the file is absent, and ReadAllText throws if the
    ''' trigger wrote nothing.
    ''' </summary>
    Private Shared Function Run(setting As String, ParamArray args() As String) As String
        Dim log = IO.Path.Combine(AppContext.BaseDirectory, "UssLog.txt")
        IO.File.Delete(log)
        Dim p As New ProcessStartInfo(IO.Path.Combine(AppContext.BaseDirectory, "RenbenexUss2Trigger"), args)
        p.Environment("USS_DB") = setting
        Process.Start(p).WaitForExit()
        Return IO.File.ReadAllText(log)
    End Function

    <Fact>
    Public Sub NamedTriggerLogsInAndSends()
        Dim log = Run(Db, "a01")
        Assert.Contains("UssTriggerMain_a01 Started", log)
        Assert.Contains("setLoginInfo Finished", log)
        ' The user name and number come from YTK_KULLANICI; 10000000146 passes the digit rule in
        ' stubs/Utils.vb: 7×(1+0+0+0+1)−0 = 14 gives tenth digit 4, and 1+1+4 = 6 gives the
        ' eleventh.
        Assert.Contains("wsUssSendAgent_a01 Sent as F.USBS 10000000146", log)
        Assert.EndsWith("UssTriggerMain_a01 Finished" & vbLf, log)
        Assert.DoesNotContain("Error !", log)
    End Sub

    <Fact>
    Public Sub NoTriggerNameRunsNothing()
        ' The whole log must be one line: an empty trigger name writes only the finish entry, with
        ' no start or send.
        Assert.Matches("^\S+ Info UssTriggerMain_ Finished\n\z", Run(Db))
    End Sub

    <Fact>
    Public Sub OneAtATimeExceptG00()
        ' A copy of sleep under the trigger's file name makes the process-name check count a
        ' second instance.
        Dim copy = IO.Path.Combine(IO.Directory.CreateTempSubdirectory.FullName, "RenbenexUss2Trigger")
        IO.File.Copy("/bin/sleep", copy)
        Dim other = Process.Start(copy, "60")
        Try
            Dim log = Run(Db, "a01")
            Assert.Contains("wsUssSendAgent_a01 Already Started", log)
            Assert.DoesNotContain("Sent", log)
            ' g00 still sends while the other instance runs.
            Assert.Contains("wsUssSendAgent_g00 Sent", Run(Db, "g00"))
        Finally
            other.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ServiceUserLoginStillSends()
        Try
            ' With no WHERE clause, SetUser changes every row of the table.
            SetUser("F.USBS", Nothing)
            Dim log = Run(Db, "a01")
            Assert.Contains("F.USBS kullanıcısı TC Kimlik No geçerli değil !", log)
            Assert.Contains("Sent as F.USBS 99999999999", log)
            SetUser("X", "10000000146")
            log = Run(Db, "a01")
            Assert.Contains("F.USBS kullanıcısı mevcut değil !", log)
            Assert.Contains("wsUssSendAgent_a01 Sent", log)
        Finally
            ' Restores the row that NamedTriggerLogsInAndSends expects.
            SetUser("F.USBS", "10000000146")
        End Try
    End Sub

    Private Shared Sub SetUser(name As String, number As String)
        Using c As New MySqlConnection(Db), cmd As New MySqlCommand("UPDATE USBSADM.YTK_KULLANICI SET USERNAME = @n, TCKIMLIKNO = @t", c)
            cmd.Parameters.AddWithValue("@n", name)
            cmd.Parameters.AddWithValue("@t", number)
            c.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub NoDatabaseIsLoggedAndSendRuns()
        ' Nothing and Port=1 are each expected to log an error, yet the send still runs.
        For Each setting In {Nothing, Db & ";Port=1"}
            Dim log = Run(setting, "a01")
            Assert.Contains("Error !", log)
            Assert.Contains("wsUssSendAgent_a01 Sent", log)
        Next
    End Sub
End Class
