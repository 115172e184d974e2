Module mConny

    Public cn As New OleDb.OleDbConnection
    Public cnd As New OleDb.OleDbConnection

    ''' <summary>
    ''' Points Conn at the Access database PathDB and opens it. No message of its own: the callers show theirs.
    ''' </summary>
    Public Function connectionDBPath(ByVal Password As String, ByRef Conn As OleDb.OleDbConnection, ByVal PathDB As String) As Boolean
        Try
            If Conn.State <> ConnectionState.Closed Then Conn.Close()
            Conn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & PathDB & IIf(Password <> "", ";Jet OLEDB:Database Password=" & Password, "")
            Conn.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
