Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The mailer's settings pointed at the test database (loaded by scripts/test.sh) and at the SMTP
''' receiver that App.config names (127.0.0.1:2525); SQL for test rows.
''' </summary>
Public Module Umgebung

    ''' <summary>
    ''' These credentials must match the test database the scripts load.
    ''' </summary>
    Public Const Verbindung As String = "Server=127.0.0.1;Database=pelrorex;Uid=pelrorex;Pwd=pelrorex;"

    ''' <summary>
    ''' These values are set on the PelroRex assembly's settings inside this test process. An empty
    ''' SMTP login and ssl False suit the plain receiver, which answers 250 and does no TLS. Mandant
    ''' 1 matches the mandant row TestdatenAnlegen inserts.
    ''' </summary>
    Public Sub EinstellungenSetzen()
        PelroRex.My.Settings.db_art = "MySQL"
        PelroRex.My.Settings.db_Connectionstring = Verbindung
        PelroRex.My.Settings.smtpserver = "127.0.0.1"
        PelroRex.My.Settings.absender = "absender@example.com"
        PelroRex.My.Settings.vorschauMailAdresse = "vorschau@example.com"
        PelroRex.My.Settings.SMTPUsername = ""
        PelroRex.My.Settings.SMTPPassword = ""
        PelroRex.My.Settings.ssl = False
        PelroRex.My.Settings.Mandant = 1
    End Sub

    ''' <summary>
    ''' All commands share one connection and run in the given order. A failing command throws and
    ''' skips the rest.
    ''' </summary>
    Public Sub Ausfuehren(ParamArray befehle As String())
        Using verbindung As New MySqlConnector.MySqlConnection(Umgebung.Verbindung)
            verbindung.Open()
            For Each befehl In befehle
                Using kommando As New MySqlConnector.MySqlCommand(befehl, verbindung)
                    kommando.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Rows for the mail tests: order 701 of address 501, order 702 without address, address 502, address 503 without e-mail.</summary>
    Public Sub TestdatenAnlegen()
        ' Tables are emptied first, so every test starts from the same rows. The INSERTs give no
        ' column list and so depend on the tables' column order. Order 702 refers to address 599,
        ' which is never inserted.
        Ausfuehren("DELETE FROM auftrag", "DELETE FROM adressen", "DELETE FROM mandant", "DELETE FROM dokument",
                   "INSERT INTO mandant VALUES (1)",
                   "INSERT INTO adressen VALUES (501, 'K-501', 'kunde501@example.com', 1), (502, 'K-502', 'kunde502@example.com', 1), (503, 'K-503', NULL, 1)",
                   "INSERT INTO auftrag VALUES (701, 501, 1), (702, 599, 1)")
    End Sub

    ''' <summary>
    ''' Templates live under StartupPath/Vorlagen/&lt;kind&gt;/&lt;name&gt;. An existing file is
    ''' overwritten, and the full path is returned for further writes.
    ''' </summary>
    Public Function Vorlage(art As String, name As String, inhalt As String) As String
        Dim ordner As String = Path.Combine(Application.StartupPath, "Vorlagen", art)
        Directory.CreateDirectory(ordner)
        File.WriteAllText(Path.Combine(ordner, name), inhalt)
        Return Path.Combine(ordner, name)
    End Function

    ''' <summary>
    ''' MailInfo.info in StartupPath is the mailer's result, such as "0,OK" or "1,FAIL". ReadAllText
    ''' throws when no run has written it yet.
    ''' </summary>
    Public Function MailInfo() As String
        Return File.ReadAllText(Path.Combine(Application.StartupPath, "MailInfo.info"))
    End Function

    ''' <summary>Waits up to 30 s for a window of that title on the display and runs the xdotool
    ''' commands given after it on the window; False when none shows.</summary>
    Public Function Fenster(titel As String, Optional befehle As String = "") As Boolean
        ' Sixty tries 500 ms apart give the 30 s limit. The ^…$ anchors demand an exact title.
        ' Exit code 0 means xdotool found the window and ran the commands.
        For versuch As Integer = 1 To 60
            Using xdotool As Process = Process.Start(New ProcessStartInfo("xdotool", $"search --name ""^{titel}$"" {befehle}") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                ' Stdout is read to its end before WaitForExit, so a full pipe cannot block the
                ' child.
                xdotool.StandardOutput.ReadToEnd()
                xdotool.WaitForExit()
                If xdotool.ExitCode = 0 Then Return True
            End Using
            Threading.Thread.Sleep(500)
        Next
        Return False
    End Function

    ''' <summary>Runs aktion and answers each modal dialog it opens: with the dialog's accept button
    ''' where bestaetigen is set, else by closing it (Cancel).</summary>
    Public Sub Beantworte(bestaetigen As Boolean, aktion As Action)
        ' A WinForms Timer only ticks while a message loop runs. A modal dialog's own loop
        ' therefore lets it answer dialogs that block inside aktion. ToList copies OpenForms,
        ' which Close changes.
        Using zeitgeber As New Timer With {.Interval = 200}
            AddHandler zeitgeber.Tick,
                Sub()
                    For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                        If bestaetigen AndAlso dialog.AcceptButton IsNot Nothing Then dialog.AcceptButton.PerformClick() Else dialog.Close()
                    Next
                End Sub
            zeitgeber.Start()
            aktion()
        End Using
    End Sub

End Module

''' <summary>A received mail: envelope recipients and the message, quoted-printable decoded.</summary>
Public Class EmpfangeneMail
    Public Empfaenger As New List(Of String)
    Public Text As String
End Class

''' <summary>A small SMTP receiver on 127.0.0.1:2525 that records what it gets.</summary>
Public Class SmtpEmpfaenger
    Implements IDisposable

    ''' <summary>
    ''' This listens on loopback only. Assembly-level DisableTestParallelization keeps two receivers
    ''' from binding port 2525 at once.
    ''' </summary>
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 2525)
    Public ReadOnly Mails As New Concurrent.ConcurrentQueue(Of EmpfangeneMail)

    Public Sub New()
        listener.Start()
        ' The listener is started before the accept loop moves to the thread pool. The port
        ' therefore accepts connections as soon as the constructor returns.
        Task.Run(AddressOf Annehmen)
    End Sub

    Private Sub Annehmen()
        Try
            Do
                ' Connections are served one at a time, and each connection gets its own
                ' EmpfangeneMail.
                Using client As TcpClient = listener.AcceptTcpClient(), strom As NetworkStream = client.GetStream(),
                      leser As New StreamReader(strom), schreiber As New StreamWriter(strom) With {.NewLine = vbCrLf, .AutoFlush = True}
                    Dim mail As New EmpfangeneMail
                    schreiber.WriteLine("220 localhost")
                    Do
                        Dim zeile As String = leser.ReadLine()
                        If zeile Is Nothing Then Exit Do
                        ' Only the command match is case-insensitive; the address comes from the
                        ' original line. For example, "RCPT TO:<a@x>" gives Substring(8) "<a@x>",
                        ' which is trimmed to "a@x".
                        Dim befehl As String = zeile.ToUpperInvariant()
                        If befehl.StartsWith("RCPT TO:") Then
                            mail.Empfaenger.Add(zeile.Substring(8).Trim(" "c, "<"c, ">"c))
                            schreiber.WriteLine("250 OK")
                        ElseIf befehl = "DATA" Then
                            schreiber.WriteLine("354 go on")
                            Dim daten As New Text.StringBuilder
                            zeile = leser.ReadLine()
                            While zeile IsNot Nothing AndAlso zeile <> "."
                                daten.Append(zeile).Append(vbCrLf)
                                zeile = leser.ReadLine()
                            End While
                            ' Soft line breaks ("=" CRLF) are removed first, then each =XX hex
                            ' pair is decoded; for example, "=3D" becomes "=". Only uppercase hex
                            ' matches.
                            mail.Text = Regex.Replace(daten.ToString().Replace("=" & vbCrLf, ""), "=([0-9A-F]{2})", Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)))
                            Mails.Enqueue(mail)
                            schreiber.WriteLine("250 OK")
                        ElseIf befehl = "QUIT" Then
                            schreiber.WriteLine("221 bye")
                            Exit Do
                        Else
                            ' Any other command, such as EHLO or MAIL FROM, simply gets 250 OK.
                            schreiber.WriteLine("250 OK")
                        End If
                    Loop
                End Using
            Loop
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener frees port 2525 and ends Annehmen through the caught exceptions.
        listener.Stop()
    End Sub
End Class
