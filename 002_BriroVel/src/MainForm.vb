Imports System.IO
Imports TwainLib.TwainOperations
Public Class MainForm

    ''' <summary>
    ''' Runs once at startup: makes sure a scan source is stored, sets up the archive path, and with
    ''' a command-line argument runs a scan without user input and closes the form.
    ''' </summary>
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            'Scanner vorbelegen
            If My.Settings.scan = "" Then 'Wenn kein Scanner hinterlegt ist->vorbelegen
                ScannerWaehlen()
            End If
            Dim archivpfad As String = AppconfigHelper.ReadConfigValue("Archivpfad")
            ' An empty "Archivpfad" value falls back to a "Dokumente" folder beside the
            ' executable, which is created if needed and written back so later reads find it.
            If archivpfad = "" Then
                archivpfad = Path.Combine(Application.StartupPath, "Dokumente")
                If Directory.Exists(archivpfad) = False Then Directory.CreateDirectory(archivpfad)
                AppconfigHelper.WriteConfigValue("Archivpfad", archivpfad)
            End If
            TextBox1.Text = archivpfad
            Dim ParameterListe As String() = Environment.GetCommandLineArgs
            ' Index 0 of GetCommandLineArgs is the program itself, so Length > 1 means at least
            ' one argument was passed; only argument 1 is used.
            If ParameterListe.Length > 1 Then
                Dim Result As String() = Scannen()
                Dim txt As String = String.Join(Environment.NewLine, Result)
                ' Argument 1 names the result file. For example, "job7" gives
                ' StartupPath\job7.txt, holding one archived file path per line, or nothing if the
                ' scan produced nothing.
                Dim listenDatei As String = Path.Combine(Application.StartupPath, ParameterListe(1) & ".txt")
                If File.Exists(listenDatei) Then File.Delete(listenDatei)
                File.WriteAllText(listenDatei, txt, System.Text.Encoding.UTF8)
                ' Closing here only happens in command-line mode; an exception before this point
                ' shows a message and keeps the form open.
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the archive paths of the copied scans, or an empty array if the scanner is
    ''' unavailable or the archive folder cannot be reached.
    ''' </summary>
    Private Function Scannen() As String()
        Dim Ergebnis As New List(Of String)
        If ScannerVerfuegbar() = False Then
            MessageBox.Show("Scanner nicht verfügbar.", "SYRINEX-Scanner", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' The stored scan source from My.Settings.scan selects the device, so ScannerWaehlen
            ' must have saved a source first.
            Dim images As List(Of String) = ScanImages(".jpg", True, My.Settings.scan)
            'Ergebnis in Archivpfad ablegen
            Dim archivpfad As String = AppconfigHelper.ReadConfigValue("Archivpfad")
            If Directory.Exists(archivpfad) = False Then MessageBox.Show($"Pfad für Dokumentenablage ist nicht erreichbar:{Environment.NewLine}{archivpfad}", "Pfad nicht erreichbar", MessageBoxButtons.OK, MessageBoxIcon.Error) : Return Ergebnis.ToArray
            For Each img In images
                Dim exportPfad As String = Path.Combine(archivpfad, Path.GetFileName(img))
                ' File.Copy without overwrite throws if a file with that name already exists in
                ' the archive; the exception reaches the caller's Catch.
                File.Copy(img, exportPfad)
                Ergebnis.Add(exportPfad)
            Next
        End If
        Return Ergebnis.ToArray
    End Function
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ScannerWaehlen()
    End Sub
    ''' <summary>
    ''' Wählt einen Scanner aus (Standard) und speichert den Standard in den Anwendungseinstellungen.
    ''' </summary>
    Private Sub ScannerWaehlen()
        Try
            Dim Ergebnis As String = GetScanSource()
            ' A non-empty result that does not start with "Fehler" is treated as a source name and
            ' saved; an empty result means nothing was chosen.
            If Ergebnis.StartsWith("Fehler") = False And Ergebnis <> "" Then
                My.Settings.scan = Ergebnis
                My.Settings.Save()
            Else
                If Ergebnis = "" Then
                    MessageBox.Show("Kein Scanner ausgewählt. Haben Sie die Software Ihres Scanners an diesem Computer installiert? Prüfen Sie ob Windows den Scanner anzeigt.", "Kein Scanner gewählt", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(Ergebnis, "Fehler")
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Fehler")
        End Try
    End Sub
    ''' <summary>
    ''' Es soll ein Ordner für den Export der Dateien festgelegt werden
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The path is stored and shown only when the dialog returns OK; cancelling leaves the
        ' configured path unchanged.
        If fbd.ShowDialog() = DialogResult.OK Then
            Dim ReturnDir As String = fbd.SelectedPath
            AppconfigHelper.WriteConfigValue("Archivpfad", ReturnDir)
            TextBox1.Text = ReturnDir
        End If
    End Sub
    ''' <summary>
    ''' Parameter, die an die Anwendung übergeben werden können
    ''' </summary>
    Structure Uebergabe
        Dim Vorgang As Integer
        Dim Adresse As Integer
        Dim Geraet As Integer
    End Structure

End Class
