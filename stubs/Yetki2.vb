' Replacement for the maker's Renbenex.Yetki2 library, which can't be had: the login and the connection setting.
Namespace Yetki2
    Public Module mYetki
        Public Login As LoginInfo

        Public Structure LoginInfo
            Public stDatabase As DatabaseInfo
            Public stUser As UserInfo
        End Structure

        Public Structure DatabaseInfo
            Public DBUsername, DBUsernameAdm As String
        End Structure

        Public Structure UserInfo
            Public ID As Integer
            Public IsAdmin As Boolean
            Public UserName, AdSoyad, TCKimlikNo As String
        End Structure

        Public Sub InitializeDataConnection()
            Dim s = Environment.GetEnvironmentVariable("USS_DB")
            If s Is Nothing Then Throw New InvalidOperationException("USS_DB is not set")
            Data.mData.inOraConn = New MySqlConnector.MySqlConnectionStringBuilder(s)
        End Sub

        Public Sub SetProvizyonInfo()
            ' No provision service stands in here, so there is nothing to load.
        End Sub
    End Module
End Namespace
