' Stand-in for Devart's dotConnect for MySQL (commercial, not served by any registry here):
' the connection, command and data adapter that the mailer calls, each handing on to the
' NuGet package MySqlConnector.

Public Class MySqlConnection
    Implements IDisposable

    Friend ReadOnly Verbindung As MySqlConnector.MySqlConnection

    Public Sub New(connectionString As String)
        Verbindung = New MySqlConnector.MySqlConnection(connectionString)
    End Sub

    Public Sub Open()
        Verbindung.Open()
    End Sub

    Public Sub Close()
        Verbindung.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Verbindung.Dispose()
    End Sub
End Class

Public Class MySqlCommand

    Friend ReadOnly Befehl As MySqlConnector.MySqlCommand

    Public Sub New(sql As String, connection As MySqlConnection)
        Befehl = New MySqlConnector.MySqlCommand(sql, connection.Verbindung)
    End Sub
End Class

Public Class MySqlDataAdapter

    Private ReadOnly Adapter As MySqlConnector.MySqlDataAdapter

    Public Sub New(command As MySqlCommand)
        Adapter = New MySqlConnector.MySqlDataAdapter(command.Befehl)
    End Sub

    Public Sub New(sql As String, connection As MySqlConnection)
        Me.New(New MySqlCommand(sql, connection))
    End Sub

    Public Function Fill(table As DataTable) As Integer
        Return Adapter.Fill(table)
    End Function
End Class
