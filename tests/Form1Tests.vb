Imports DevExpress.XtraEditors

''' <summary>The main window's jobs, through Business and sql as Form1 calls them.</summary>
Public Class Form1Tests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so EinstellungenSetzen runs before every one of
    ''' them.
    ''' </summary>
    Public Sub New()
        EinstellungenSetzen()
    End Sub

    <Fact>
    Public Sub ConnectionStringFollowsTheDatabaseKind()
        ' OLE DB keys become SqlClient keys: SSPI turns into Trusted_Connection=yes, Data Source
        ' into Server, and Initial Catalog into Database; db_art becomes MSSQL.
        Assert.Equal("Server=SRV;Database=DB;Trusted_Connection=yes;",
                     Business.ErstelleConnectionstring("Provider=SQLOLEDB;Integrated Security=SSPI;Data Source=SRV;Initial Catalog=DB;"))
        Assert.Equal("MSSQL", PelroRex.My.Settings.db_art)
        ' A SQL login keeps its user and password, and the kind stays MSSQL.
        Assert.Equal("Server=SRV;Database=DB;User Id=sa;Password=geheim;",
                     Business.ErstelleConnectionstring("Data Source=SRV;Initial Catalog=DB;User ID=sa;Password=geheim;"))
        Assert.Equal("MSSQL", PelroRex.My.Settings.db_art)

        ' A fresh temp folder plays the manager's folder. A DRIVER={MySQL} line in it must give
        ' Verbindung and switch db_art to MySQL.
        Dim manager As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(manager)
        File.WriteAllText(Path.Combine(manager, "AFSSOFTWARE.CON"), "DRIVER={MySQL};SERVER=127.0.0.1;DATABASE=pelrorex;UID=pelrorex;PWD=pelrorex;")
        Assert.Equal(Verbindung, Business.GetSYRINEXManagerConnectionstring(manager))
        Assert.Equal("MySQL", PelroRex.My.Settings.db_art)
    End Sub

    <Fact>
    Public Sub ExeConfigPresetsNoUserSettings()
        ' Mono's settings provider saves an empty userSettings when the exe's config presets them.
        Assert.DoesNotContain("<userSettings>", File.ReadAllText(GetType(Form1).Assembly.Location & ".config"))
    End Sub

    <Fact>
    Public Sub TemplatesAreListedForOneKindOnly()
        ' Each kind has its own folder. A .txt file fails the extension filter, and an .html file
        ' under adressen must not show up for auftrag.
        Vorlage("auftrag", "Angebot.rtf", "")
        Vorlage("auftrag", "Notiz.txt", "")
        Vorlage("adressen", "Geburtstag.html", "")

        Dim vorlagen As List(Of String) = Business.GetMailVorlagen("auftrag", {".rtf", ".html"})
        Assert.Contains("Angebot.rtf", vorlagen)
        Assert.DoesNotContain("Notiz.txt", vorlagen)
        Assert.DoesNotContain("Geburtstag.html", vorlagen)
    End Sub

    <Fact>
    Public Sub ChosenTemplateGivesSubjectBodyAndStartLine()
        ' Three \par paragraphs: the first, "Ihre Information", becomes the subject and the other
        ' two the body.
        Dim datei As String = Vorlage("adressen", "Info.rtf", "{\rtf1\ansi Ihre Information\par Guten Tag,\par bis bald\par}")
        Dim editor As New DevExpress.XtraRichEdit.RichEditControl
        Dim betreff As New TextEdit
        Dim aufruf As New ButtonEdit
        Dim liste As New ListBoxControl
        Dim art As New ToggleSwitch With {.IsOn = True}
        liste.Items.Add("Info.rtf")
        liste.SelectedIndex = 0

        Business.OpenFile(datei, editor, betreff, liste, aufruf, art)
        Assert.Equal("Ihre Information", betreff.Text)
        ' StartsWith leaves room for the line break that can follow the last paragraph.
        Assert.StartsWith("Guten Tag," & vbCrLf & "bis bald", editor.Text)
        ' The start line is the exe, 1 where MailWatcher reads the ID, the template name and the
        ' kind chosen by the toggle.
        Assert.Equal(Application.ExecutablePath & " 1 Info.rtf adressen", aufruf.Text)

        art.IsOn = False
        Business.OpenFile(datei, editor, betreff, liste, aufruf, art)
        Assert.EndsWith(" 1 Info.rtf auftrag", aufruf.Text)

        ' With nothing selected, the subject still comes from the file that is passed.
        liste.SelectedIndex = -1
        Business.OpenFile(datei, editor, betreff, liste, aufruf, art)
        Assert.Equal("Ihre Information", betreff.Text)
    End Sub

    <Fact>
    Public Sub NewTemplateKeepsAnExistingOneAndCancelCreatesNone()
        Dim neu As String = Path.Combine(Application.StartupPath, "Vorlagen", "auftrag", "Vorlage.rtf")
        Dim ohneName As String = Path.Combine(Application.StartupPath, "Vorlagen", "auftrag", ".rtf")
        ' File.Delete does not throw on a missing file, so each run starts without either
        ' template.
        File.Delete(neu)
        File.Delete(ohneName)
        Beantworte(True, Sub() Business.CreateNewMailVorlage("auftrag", "rtf"))
        Assert.True(File.Exists(neu))

        ' Content written here must survive a second create with the same answer.
        File.WriteAllText(neu, "{\rtf1 Inhalt}")
        Beantworte(True, Sub() Business.CreateNewMailVorlage("auftrag", "rtf"))
        Assert.Equal("{\rtf1 Inhalt}", File.ReadAllText(neu))

        ' With False no nameless ".rtf" may be created.
        Beantworte(False, Sub() Business.CreateNewMailVorlage("auftrag", "rtf"))
        Assert.False(File.Exists(ohneName))
    End Sub

    <Fact>
    Public Sub SqlFunctionsWorkAgainstTheTestDatabase()
        ' This test needs the MySQL test database that Verbindung reaches.
        Assert.True(sql.SQLTestConnection(Verbindung, "MySQL"))
        Assert.Contains("pelrorex", sql.Mydatabases(Verbindung))
        ' Deleting first keeps repeated runs from adding a second row for mandant 9, which
        ' Assert.Single would reject.
        sql.SqlSET("DELETE FROM mandant WHERE mandant = 9", Verbindung, "MySQL")
        sql.SqlSET("INSERT INTO mandant VALUES (9)", Verbindung, "MySQL")
        Dim tabelle As DataTable = sql.SqlDt("SELECT mandant FROM mandant WHERE mandant = 9", Verbindung, "MySQL")
        Assert.Equal(9, Convert.ToInt32(Assert.Single(tabelle.Rows.Cast(Of DataRow)).Item(0)))
    End Sub

End Class
