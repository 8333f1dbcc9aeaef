' Entry point for a run started by a trigger name passed as the first argument. It writes start
' and finish entries to the log, and for any trigger other than "g00" it stops if a trigger is
' already open. Next it opens the data connection and fills the shared login state from a fixed
' user row. It then runs the version check and starts the send agent only when that check passes.
' Errors during connection or login setup are logged but do not stop the run.
Imports Renbenex.Uss2Engine

Friend Class Main

    <STAThread()>
    Public Shared Sub Main(ByVal args() As String)

        Dim triggername As String
        Try

            If args.Length > 0 Then
                triggername = args(0)
            End If

            ' With no arguments triggername stays Nothing, which VB treats as equal to "", so a
            ' missing argument and an empty one both end the run before anything is logged.
            If triggername = "" Then
                Exit Sub
            End If

            clsUssInterface.writeUssLogToFile("Info", "UssTriggerMain_" & triggername & " Started")

            ' "g00" skips the already-open check, so it can run while another trigger is open.
            If triggername <> "g00" Then
                If clsUssInterface.isTriggerOpened() Then
                    clsUssInterface.writeUssLogToFile("Info", "wsUssSendAgent_" & triggername & " Already Started")
                    Exit Sub
                End If
            End If

            Try
                Renbenex.Yetki2.mYetki.InitializeDataConnection()
                Call setLoginInfo()
            Catch ex As Exception
                clsUssInterface.writeUssLogToFile("Error !", "[UssTriggerMain-InitializeConnection]" & ex.Message)
            End Try

            Dim ussInterface As New clsUssInterface
            ' When the version check returns False the agent is not started, but the Finally block
            ' still logs the finish entry.
            If Not ussInterface.wsUssCheckUpdateVersion(False, triggername) Then Exit Sub
            ussInterface.wsUssSendAgent(triggername)

        Catch ex As Exception
            clsUssInterface.writeUssLogToFile("Error !", "[UssTriggerMain_" & triggername & "]" & ex.Message)
        Finally
            clsUssInterface.writeUssLogToFile("Info", "UssTriggerMain_" & triggername & " Finished")
        End Try

    End Sub

    Public Shared Sub setLoginInfo()

        Dim p As String = "setLoginInfo"
        Dim dtr As DataTableReader

        ' Both usernames must be set before the query, because the admin name (connection user id
        ' plus "ADM", e.g. "APP" gives "APPADM") is the schema that owns the queried table.
        Renbenex.Yetki2.mYetki.Login.stDatabase.DBUsername = Renbenex.Data.mData.inOraConn.UserId
        Renbenex.Yetki2.mYetki.Login.stDatabase.DBUsernameAdm = Renbenex.Data.mData.inOraConn.UserId & "ADM"

        Try
            clsUssInterface.writeUssLogToFile("Info", p & " Started")

            dtr = Renbenex.Data.mData.DataUtils.ExecuteDataReader("SELECT ID, nvl(TCKIMLIKNO,'99999999999') AS TCKIMLIKNO FROM " & Renbenex.Yetki2.mYetki.Login.stDatabase.DBUsernameAdm & ".YTK_KULLANICI T WHERE T.USERNAME='F.USBS'" _
                                                                 , System.Data.CommandBehavior.SingleRow _
                                                                 , "getUserInfo", False, "", Nothing, "", Nothing, "", Nothing, "", Nothing, "", Nothing)
            ' A missing row is only logged, and Read then returns False, so the login user fields
            ' keep their previous values.
            If Not dtr.HasRows Then
                clsUssInterface.writeUssLogToFile("Error !", "[" & p & "]F.USBS kullanıcısı mevcut değil !")
            End If

            If dtr.Read Then
                ' An invalid number is logged but does not block filling the login fields below.
                If Not Renbenex.Utils.mFunctions.CheckTCKimlikNo(dtr("TCKIMLIKNO").ToString, False, False) Then
                    clsUssInterface.writeUssLogToFile("Error !", "[" & p & "]F.USBS kullanıcısı TC Kimlik No geçerli değil !")
                End If

                Call Renbenex.Yetki2.mYetki.SetProvizyonInfo()

                Renbenex.Yetki2.mYetki.Login.stUser.ID = CInt(dtr("ID"))
                Renbenex.Yetki2.mYetki.Login.stUser.IsAdmin = True
                Renbenex.Yetki2.mYetki.Login.stUser.UserName = "F.USBS"
                Renbenex.Yetki2.mYetki.Login.stUser.AdSoyad = "RENBENEX USBS"
                Renbenex.Yetki2.mYetki.Login.stUser.TCKimlikNo = dtr("TCKIMLIKNO").ToString
            End If
        Catch ex As Exception
            clsUssInterface.writeUssLogToFile("Error !", "[" & p & "]" & ex.Message)
        Finally
            clsUssInterface.writeUssLogToFile("Info", p & " Finished")
        End Try
    End Sub

End Class
