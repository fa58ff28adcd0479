Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports System.Text.RegularExpressions
Imports DevExpress.XtraRichEdit
Imports System.IO
Imports DevExpress.XtraBars

Public Class Business

    ''' <summary>
    ''' Erstellt einen MySQL- oder MSSQL-Connecitonstring anhand des übergebenen Strings.
    ''' </summary>
    ''' <param name="source">Connectionstring</param>
    ''' <returns>SYRINEX-Manager-Connectionstring für OLEDB</returns>
    Public Shared Function ErstelleConnectionstring(source As String) As String
        'überprüfen ob sbhängigkeit unterprüft wird
        If source.Contains("UID") = False Then
            'MSSQL

            'Datenbankart speichern
            My.Settings.db_art = "MSSQL"
            ' The saved type decides which quoting HoleEmailEmpfaenger uses, backticks for MySQL
            ' and brackets for MSSQL, so it is stored before returning.
            My.Settings.Save()

            ' Contains is case-sensitive, so only this exact spelling selects Windows login.
            If source.Contains("Integrated Security") Then

                'MSSQL integrated Security
                Dim server As String
                Dim database As String

                ' The match keeps the trailing semicolon and only the key is stripped, so each
                ' part ends in ";" and the format below needs no separators. Example: "Data
                ' Source=SRV;Initial Catalog=DB;" gives
                ' "Server=SRV;Database=DB;Trusted_Connection=yes;".
                server = Regex.Match(source, "Data Source=(.*?);", RegexOptions.IgnoreCase).Value.Replace("Data Source=", "")
                ' A value is found only if a semicolon follows it, so the last key in the file
                ' must also end with ";".
                database = Regex.Match(source, "Initial Catalog=(.*?);", RegexOptions.IgnoreCase).Value.Replace("Initial Catalog=", "")
                Return String.Format("Server={0}Database={1}Trusted_Connection=yes;", server, database)
            Else
                'MSSQL custom Login
                Dim server As String
                Dim database As String
                Dim userid As String
                Dim pwd As String

                server = Regex.Match(source, "Data Source=(.*?);", RegexOptions.IgnoreCase).Value.Replace("Data Source=", "")
                database = Regex.Match(source, "Initial Catalog=(.*?);", RegexOptions.IgnoreCase).Value.Replace("Initial Catalog=", "")
                userid = Regex.Match(source, "User ID=(.*?);", RegexOptions.IgnoreCase).Value.Replace("User ID=", "")
                pwd = Regex.Match(source, "Password=(.*?);", RegexOptions.IgnoreCase).Value.Replace("Password=", "")
                Return String.Format("Server={0}Database={1}User Id={2}Password={3}", server, database, userid, pwd)

            End If
        Else

            'Datenbankart speichern
            My.Settings.db_art = "MySQL"
            My.Settings.Save()

            'MySQL
            Dim server As String
            Dim database As String
            Dim userid As String
            Dim pwd As String

            ' Same scheme as MSSQL: "SERVER=h;DATABASE=d;UID=u;PWD=p;" becomes
            ' "Server=h;Database=d;Uid=u;Pwd=p;".
            server = Regex.Match(source, "SERVER=(.*?);", RegexOptions.IgnoreCase).Value.Replace("SERVER=", "")
            database = Regex.Match(source, "DATABASE=(.*?);", RegexOptions.IgnoreCase).Value.Replace("DATABASE=", "")
            userid = Regex.Match(source, "UID=(.*?);", RegexOptions.IgnoreCase).Value.Replace("UID=", "")
            pwd = Regex.Match(source, "PWD=(.*?);", RegexOptions.IgnoreCase).Value.Replace("PWD=", "")
            Return String.Format("Server={0}Database={1}Uid={2}Pwd={3}", server, database, userid, pwd)

        End If
    End Function

    ''' <summary>
    '''  Welcher anhand des Datenbankstrings aus dem SYRINEX-Manager-Ordner erstellt wird.
    ''' </summary>
    ''' <param name="afssoftwareOrdner">SYRINEX-Manager-Ordner</param>
    ''' <returns>SYRINEX-Manager-Connectionstring für OLEDB</returns>
    Public Shared Function GetSYRINEXManagerConnectionstring(afssoftwareOrdner As String) As String
        Try
            ' Any read error, such as a missing file or denied access, is caught here. The caller
            ' then gets Nothing instead of a connection string.
            Return ErstelleConnectionstring(System.IO.File.ReadAllText(Path.Combine(afssoftwareOrdner, "AFSSOFTWARE.CON")))
        Catch
            XtraMessageBox.Show("Die Datenbankverbindung konnte nicht ausgelsesen werden. Btite stellen Sie sicher, dass sich der SYRINEX-Mailer-Ordner in einem Unterorder des SYRINEX-Manager-Verzeichnisses liegt.")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Erstellt eine neue leere Mailvorlage falls diese noch nicht exisitert
    ''' </summary>
    ''' <param name="ordner">Ordner</param>
    ''' <param name="endung">Endung</param>
    Public Shared Sub CreateNewMailVorlage(ordner As String, endung As String)

        'Vorlagen-Ordner erstellen                      
        If Not Directory.Exists(Path.Combine(Application.StartupPath, "Vorlagen")) Then
            ' Both subfolders are always created, whatever ordner is, so the later file creation
            ' or search finds its folder.
            Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Vorlagen"))
        End If
        If Not Directory.Exists(Path.Combine(Application.StartupPath, "Vorlagen", "auftrag")) Then
            Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Vorlagen", "auftrag"))
        End If
        If Not Directory.Exists(Path.Combine(Application.StartupPath, "Vorlagen", "adressen")) Then
            Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Vorlagen", "adressen"))
        End If

        'Name der Vorlage abfragen
        Dim dateiname As String = XtraInputBox.Show("Name der Vorlage:", Application.ProductName, "Vorlage")
        If String.IsNullOrEmpty(dateiname) Then Return

        'Datei erzeugen, falls sie noch nicht existiert
        Dim datei As String = Path.Combine(Application.StartupPath, "Vorlagen", ordner, String.Format("{0}.{1}", dateiname, endung))
        If Not File.Exists(datei) Then File.Create(datei).Dispose()

        'Info an den Nutzer
        XtraMessageBox.Show(String.Format("Die Vorlage '{0}' wurde erstellt.", dateiname), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Gibt einen Liste aller Mailvorlagen anhand des angegeben Ornders und der angegeben Endung zurück.
    ''' </summary>
    ''' <param name="ordner">Ordner</param>
    ''' <returns>Liste aller Mailvorlagen</returns>
    Public Shared Function GetMailVorlagen(ordner As String, endungen As String()) As List(Of String)

        'Prüfen ob schon Vorlagenordner existieren. Wenn nicht, Verzeichnisse anlegen.
        If Not Directory.Exists(Path.Combine(Application.StartupPath, "Vorlagen")) Then
            Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Vorlagen"))
        End If
        If Not Directory.Exists(Path.Combine(Application.StartupPath, "Vorlagen", "auftrag")) Then
            Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Vorlagen", "auftrag"))
        End If
        If Not Directory.Exists(Path.Combine(Application.StartupPath, "Vorlagen", "adressen")) Then
            Directory.CreateDirectory(Path.Combine(Application.StartupPath, "Vorlagen", "adressen"))
        End If

        'Mailvorlagen abfragen
        Dim vorlagen As New List(Of String)
        For I As Integer = 0 To endungen.Count - 1
            ' Each extension is searched on its own and subfolders are included, so a file
            ' matching two patterns appears twice. A three-letter pattern such as "*.htm" also
            ' matches ".html" files.
            vorlagen.AddRange(Directory.GetFiles(Path.Combine(Application.StartupPath, "Vorlagen", ordner), String.Format("*{0}", endungen(I)), SearchOption.AllDirectories).ToList)
        Next

        'Dateipfad schneiden
        For I As Integer = 0 To vorlagen.Count - 1
            ' Only the file name is kept, so files with the same name in different subfolders look
            ' identical in the list.
            vorlagen(I) = Path.GetFileName(vorlagen(I))
        Next

        Return vorlagen
    End Function

    ''' <summary>
    ''' Ermittelt die E-Mail-Empfängeradresse anhand der adresse id oder auftragsid
    ''' </summary>
    ''' <param name="id">ID</param>
    ''' <param name="Bezugsindikator"></param>
    ''' <param name="kundennummer"></param>
    ''' <returns>E-Mail-ADresse des Empfängers</returns>
    Public Shared Function HoleEmailEmpfaenger(id As Integer, Bezugsindikator As String, ByRef kundennummer As String) As String

        Dim m As DataTable = Nothing

        ' Bezugsindikator must be "auftrag" or "adressen"; any other value leaves m as Nothing and
        ' the read of m.Rows below throws.
        Select Case Bezugsindikator

            Case "auftrag"

                'adresse abfragen
                If My.Settings.db_art = "MySQL" Then
                    ' The LEFT JOIN still returns a row for an order without an address, with
                    ' NULL columns, which ToString turns into "". Rows(0) needs at least one row,
                    ' so an unknown id throws here.
                    m = sql.SqlDt(String.Format("SELECT adressen.`E-Mail` AS Mail,adressen.nummer FROM auftrag LEFT OUTER JOIN adressen ON (adressen.adresse = auftrag.Adresse1) WHERE auftrag.auftrag= {0};", id), My.Settings.db_Connectionstring, My.Settings.db_art)
                    ' Column 1 is adressen.nummer and column 0 is Mail, as listed in the SELECT.
                    kundennummer = m.Rows(0)(1).ToString
                Else
                    m = sql.SqlDt(String.Format("SELECT adressen.[E-Mail] AS Mail,adressen.nummer FROM auftrag LEFT OUTER JOIN adressen ON (adressen.adresse = auftrag.Adresse1) WHERE auftrag.auftrag = {0};", id), My.Settings.db_Connectionstring, My.Settings.db_art)
                    kundennummer = m.Rows(0)(1).ToString
                End If

            Case "adressen"

                'Kundennummer zuweisen
                If My.Settings.db_art = "MySQL" Then
                    m = sql.SqlDt(String.Format("SELECT adressen.`E-Mail` AS Mail,adressen.nummer FROM adressen WHERE adressen.adresse = {0};", id), My.Settings.db_Connectionstring, My.Settings.db_art)
                    kundennummer = m.Rows(0)(1).ToString
                Else
                    m = sql.SqlDt(String.Format("SELECT adressen.[E-Mail] AS Mail,adressen.nummer FROM adressen WHERE adressen.adresse = {0};", id), My.Settings.db_Connectionstring, My.Settings.db_art)
                    kundennummer = m.Rows(0)(1).ToString
                End If
        End Select

        ' An empty or NULL mail field gives Nothing, so callers must handle a missing recipient.
        If Not String.IsNullOrEmpty(m.Rows(0)(0).ToString) Then
            Return m.Rows(0)(0).ToString
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Lädt die Datei im angegebenen Pfad in einen Texteditor.
    ''' </summary>
    ''' <param name="dateipath">Dateipfad</param>
    ''' <param name="RichEditControl1">RichEditControl</param>
    ''' <param name="Textedit">Textedit</param>
    Public Shared Sub OpenFile(dateipath As String, RichEditControl1 As DevExpress.XtraRichEdit.RichEditControl, Textedit As TextEdit, lstbox As ListBoxControl, button As ButtonEdit, ts As ToggleSwitch)

        'Ausgewählte Vorlage in den DocEditor laden
        If Not lstbox.SelectedItem?.ToString = Nothing Then

            'textbox leeren
            Textedit.Text = ""
            RichEditControl1.Text = ""

            'Vorlage in Docviewer laden
            RichEditControl1.LoadDocument(dateipath)
            'Betreffzeile in Betreff übertragen
            Dim zeilen As List(Of String) = RichEditControl1.Text.Split(Convert.ToChar(vbCr)).ToList

            'Überprüfen, ob das Dokument mindestens zwei Zeilen enthält und die Vorlage somit einen Betreff entält
            If zeilen.Count >= 2 Then

                'Parameterstring zusammenfügen
                button.Text = GetCompleteParameter(lstbox, ts)

                'Betreff von Dokument trennen
                Textedit.Text = zeilen(0)
                ' The subject is the first paragraph, split at CR. ReplaceAll removes every
                ' paragraph equal to that line, not just the first one.
                RichEditControl1.Document.ReplaceAll(zeilen(0) & vbNewLine, "", DevExpress.XtraRichEdit.API.Native.SearchOptions.None)
            Else

                'Betreffparameter zurückschreiben
                Textedit.Text = ""
                ' A document of one paragraph counts as having no subject, and the editor is left
                ' empty.
                RichEditControl1.Text = ""

            End If

            'Neuzeichnen des Editors
            RichEditControl1.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Lädt die Datei im angegebenen Pfad in eine richeditcontrol.
    ''' </summary>
    ''' <param name="dateipath">Dateipfad</param>
    ''' <param name="RichEditControl1">RichEditControl</param>
    Public Shared Sub OpenFile(dateipath As String, RichEditControl1 As RichEditControl)
        Try
            RichEditControl1.Text = Nothing
            ' EndsWith is case-sensitive. Any other ending, ".HTML" included, is loaded as RTF.
            If dateipath.EndsWith(".html") Then
                RichEditControl1.LoadDocument(dateipath, DevExpress.XtraRichEdit.DocumentFormat.Html)
            Else
                RichEditControl1.LoadDocument(dateipath, DevExpress.XtraRichEdit.DocumentFormat.Rtf)
                Dim zeilen As List(Of String) = RichEditControl1.Text.Split(Convert.ToChar(vbCr)).ToList

                'Überprüfen, ob das Dokument mindestens zwei Zeilen enthält und die Vorlage somit einen Betreff entält
                If zeilen.Count < 2 Then

                    'Betreffparameter zurückschreiben
                    RichEditControl1.Text = ""

                End If

                'Neuzeichnen des Editors
                RichEditControl1.Refresh()
            End If

        Catch ex As Exception
            ' Every exception gets this message, including format errors in a file that does
            ' exist.
            XtraMessageBox.Show("Es konnte keine Vorlage mit dem angegebenen namen gefunden werden.")
        End Try
    End Sub

    ''' <summary>
    ''' Gibt den Parameterstring für den SYRINEX-Mailer für die Funktion 'Empfänger aus dem Kunden extrahieren' zurück.
    ''' </summary>
    ''' <returns>Parameterstring</returns>
    Private Shared Function GetCompleteParameter(lstbox As ListBoxControl, ts As DevExpress.XtraEditors.ToggleSwitch) As String
        ' The argument order is path, onr, template, then type. Example: "<exe> 1 Vorlage.rtf
        ' adressen".
        Dim onr As String = "1"
        Try
            Dim parameter As String = ""

            ' A switch that is on selects addresses, and off selects orders.
            Select Case ts.IsOn
                Case True
                    parameter = String.Format("{0} {2} {1} adressen", Application.ExecutablePath, lstbox.SelectedItem, onr)
                Case False
                    parameter = String.Format("{0} {2} {1} auftrag", Application.ExecutablePath, lstbox.SelectedItem, onr)
            End Select


            Return parameter
        Catch ex As Exception
            XtraMessageBox.Show(String.Format("Fehler beim Zusammenfügen des Paramtersstrings. Fehlermeldung:{0}", ex.InnerException))
            Return ""
        End Try

    End Function

End Class
