''' <summary>
''' The scanner program, started as BriroVel.exe under Mono from a copy of its build in a fresh
''' folder, with the stand-in scanner's page folder and its own settings folder.
''' </summary>
Public Class ScannerTests

    ''' <summary>
    ''' xUnit creates the class anew for each test, so each test gets its own program folder. Config
    ''' edits and archived files therefore never carry over.
    ''' </summary>
    Private ReadOnly programmOrdner As String = Path.Combine(Path.GetTempPath(), "BriroVel-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly seitenOrdner As String = Path.Combine(programmOrdner, "Seiten")

    Public Sub New()
        Directory.CreateDirectory(seitenOrdner)
        Dim quelle As String = AppDomain.CurrentDomain.BaseDirectory
        For Each datei In Directory.GetFiles(quelle)
            Dim name As String = Path.GetFileName(datei)
            ' Only the program's own files, TwainLib and System.* assemblies are copied.
            ' "BriroVel." also matches BriroVel.exe.config, which Archivpfad reads and the third
            ' test edits.
            If name.StartsWith("BriroVel.") OrElse name.StartsWith("TwainLib.") OrElse name.StartsWith("System.") Then
                File.Copy(datei, Path.Combine(programmOrdner, name))
            End If
        Next
        ' Two 8×8 PNG pages go into the folder passed as SCANNER_PAGES; a scan is expected to
        ' archive exactly two files.
        For Each seite In {"1.png", "2.png"}
            Using bild As New Drawing.Bitmap(8, 8)
                bild.Save(Path.Combine(seitenOrdner, seite), Drawing.Imaging.ImageFormat.Png)
            End Using
        Next
    End Sub

    Private Function Starte(argumente As String) As Process
        ' The exe path is quoted because temp paths may contain spaces. The working directory is
        ' the program folder, where the tests later look for <argument>.txt.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(programmOrdner, "BriroVel.exe") & """ " & argumente)
        info.UseShellExecute = False
        info.WorkingDirectory = programmOrdner
        info.EnvironmentVariables("SCANNER_PAGES") = seitenOrdner
        info.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(programmOrdner, "Einstellungen")
        Return Process.Start(info)
    End Function

    ''' <summary>
    ''' This reads the appSettings-style add element whose key is Archivpfad. Single throws when
    ''' that key is absent or duplicated.
    ''' </summary>
    Private Function Archivpfad() As String
        Dim config = Xml.Linq.XDocument.Load(Path.Combine(programmOrdner, "BriroVel.exe.config"))
        Return config.Descendants("add").Single(Function(e) e.Attribute("key").Value = "Archivpfad").Attribute("value").Value
    End Function

    <Fact>
    Public Sub StartWithoutArgumentOpensWindowAndSavesArchiveFolder()
        Using programm As Process = Starte("")
            Try
                ' WaitForExit returning False after 8 s means the window is still open. By then
                ' the program is expected to have created Dokumente and saved it as the archive
                ' path.
                Assert.False(programm.WaitForExit(8000), "the window should stay open")
                Dim dokumente As String = Path.Combine(programmOrdner, "Dokumente")
                Assert.True(Directory.Exists(dokumente))
                Assert.Equal(dokumente, Archivpfad())
            Finally
                If Not programm.HasExited Then programm.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub StartWithArgumentScansArchivesAndWritesListFile()
        Using programm As Process = Starte("A1")
            Assert.True(programm.WaitForExit(60000), "the program should close by itself")
        End Using
        ' The archive path is read from the config only after the program has exited. The list
        ' file holds full paths, compared after sorting both sides.
        Dim archiviert As String() = Directory.GetFiles(Archivpfad())
        Assert.Equal(2, archiviert.Length)
        Assert.All(archiviert, Sub(datei) Assert.Equal(".jpg", Path.GetExtension(datei)))
        Dim liste As String() = File.ReadAllLines(Path.Combine(programmOrdner, "A1.txt"))
        Assert.Equal(archiviert.OrderBy(Function(d) d), liste.OrderBy(Function(d) d))
    End Sub

    <Fact>
    Public Sub UnreachableArchiveFolderGivesEmptyListFileAndCloses()
        Dim config As String = Path.Combine(programmOrdner, "BriroVel.exe.config")
        ' The edit only takes effect when the copied config has exactly an empty value for
        ' Archivpfad. It points the archive at a "fehlt" subfolder that is never created.
        File.WriteAllText(config, File.ReadAllText(config).Replace("""Archivpfad"" value=""""", $"""Archivpfad"" value=""{programmOrdner}/fehlt"""))
        Using programm As Process = Starte("A2")
            Try
                ' xdotool focuses the message box and presses Return to dismiss it. After that the
                ' program must exit by itself and leave an empty A2.txt.
                Assert.True(Fenster("Pfad nicht erreichbar", "windowfocus --sync key Return"), "the box should show")
                Assert.True(programm.WaitForExit(20000), "the program should close by itself")
            Finally
                If Not programm.HasExited Then programm.Kill()
            End Try
        End Using
        Assert.Equal("", File.ReadAllText(Path.Combine(programmOrdner, "A2.txt")))
    End Sub

End Class
