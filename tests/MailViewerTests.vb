Imports System.Drawing

''' <summary>The mail window as Main creates it, and the rules its job rests on.</summary>
Public Class MailViewerTests
    Implements IDisposable

    Private ReadOnly empfaenger As New SmtpEmpfaenger

    Public Sub New()
        EinstellungenSetzen()
        TestdatenAnlegen()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        empfaenger.Dispose()
    End Sub

    <Fact>
    Public Sub OpensTemplateFilledAndSendsIt()
        ' The attachment file really exists; the template also names the same path with ".fehlt",
        ' which never exists, so exactly one attachment is expected.
        Dim anhang As String = Path.Combine(Path.GetTempPath(), "rechnung701.pdf")
        File.WriteAllText(anhang, "PDF")
        ' Vorlage is called with empty content only to create the folder and get the full path;
        ' the bitmap then overwrites that file, so the template's img src="logo.png" points at a
        ' real file next to Rechnung.html.
        Dim bild As String = Vorlage("auftrag", "logo.png", "")
        Using logo As New Bitmap(4, 4)
            logo.Save(bild, Imaging.ImageFormat.Png)
        End Using
        ' The first paragraph is expected to become the subject and to leave the body. Each
        ' ___table.column___ is expected to be filled from the row the arguments select. The
        ' dokument table has no rows after TestdatenAnlegen, so ___dokument.auftrag___ is expected
        ' to read "[leer]". The lines after the "#-#" marker list attachment paths and must not
        ' reach the body.
        Vorlage("auftrag", "Rechnung.html",
                "<html><body><p>Rechnung ___adressen.nummer___</p><p>Guten Tag ___adressen.nummer___,</p>" &
                "<p>Dokument ___dokument.auftrag___</p><p><img src=""logo.png""></p><p>#-#</p>" &
                $"<p>{anhang}</p><p>{anhang}.fehlt</p></body></html>")
        ' Arguments are in the order Main would pass them: id 701, template file name, and the
        ' kind "auftrag". The kind is also the folder name that Vorlage wrote the template into.
        Fehlerbehandlung.CommandLineArgs = Array.AsReadOnly({"701", "Rechnung.html", "auftrag"})

        Using fenster As New MailViewer
            ' K-501 is not in the order row itself; the expected values come from order 701 via
            ' its address 501.
            Assert.Equal("Rechnung K-501", fenster.txtBetreff.Text)
            Assert.Equal("absender@example.com", fenster.TokenVon.EditValue)
            Assert.Equal("kunde501@example.com", fenster.TokenAn.EditValue)
            Assert.Equal("rechnung701.pdf", fenster.TokenAnhang.EditValue)
            ' The editor text is expected to hold each HTML paragraph as its own CRLF-separated
            ' line.
            Assert.Contains("Guten Tag K-501," & vbCrLf & "Dokument [leer]", fenster.RichEditControl1.Text)
            Assert.DoesNotContain("#-#", fenster.RichEditControl1.Text)
            Assert.DoesNotContain("Rechnung K-501", fenster.RichEditControl1.Text)

            fenster.TokenBcc.EditValue = "bcc@example.com"
            fenster.Show()
            fenster.TokenCC.Text = "CC@Example.com"
            fenster.ValidateChildren()
            ' OnDragDrop is protected, so reflection calls it directly to simulate dropping plain
            ' text. Text is not a file, so the attachment list must stay unchanged.
            Dim ablegen = GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ablegen.Invoke(fenster.TokenAnhang, {New DragEventArgs(New DataObject(DataFormats.Text, "Text"), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal("rechnung701.pdf", fenster.TokenAnhang.EditValue)
            ' The send is expected to finish within the click, because the receiver's queue is
            ' checked right after the form is disposed.
            fenster.BtnSendMail.PerformClick()
        End Using

        Assert.Equal("0,OK", MailInfo())
        Dim mail As EmpfangeneMail = Assert.Single(empfaenger.Mails)
        ' Envelope recipients are expected in To, CC, Bcc order.
        Assert.Equal({"kunde501@example.com", "CC@Example.com", "bcc@example.com"}, mail.Empfaenger)
        Assert.Contains("Subject: Rechnung K-501", mail.Text)
        Assert.Contains("filename=rechnung701.pdf", mail.Text)
        ' The local image is expected to be rewritten to cid:Bild1.png and embedded with the
        ' matching content-ID. The receiver has already decoded quoted-printable, so the HTML can
        ' be matched in one piece.
        Assert.Contains("<p>Guten Tag K-501,</p><p>Dokument [leer]</p><p><img src=""cid:Bild1.png""></p>", mail.Text)
        Assert.DoesNotContain("#-#", mail.Text)
        Assert.Contains("content-ID: <Bild1.png>", mail.Text)
    End Sub

    <Fact>
    Public Sub RecipientIsFoundForOrderAndAddress()
        ' The customer number is a ByRef output that each call overwrites.
        Dim kundennummer As String = ""
        Assert.Equal("kunde501@example.com", Business.HoleEmailEmpfaenger(701, "auftrag", kundennummer))
        Assert.Equal("K-501", kundennummer)
        Assert.Equal("kunde502@example.com", Business.HoleEmailEmpfaenger(502, "adressen", kundennummer))
        Assert.Equal("K-502", kundennummer)
        ' Address 503 has a NULL e-mail, so no recipient is returned, yet the customer number is
        ' still set.
        Assert.Null(Business.HoleEmailEmpfaenger(503, "adressen", kundennummer))
        Assert.Equal("K-503", kundennummer)
        ' Order 702 points at address 599, which does not exist. Both the address and the number
        ' come back empty.
        Assert.Null(Business.HoleEmailEmpfaenger(702, "auftrag", kundennummer))
        Assert.Equal("", kundennummer)
    End Sub

    <Fact>
    Public Sub StartWithoutSettingsAsksForThem()
        ' A fresh, empty XDG_DATA_HOME for each run means the child process finds no saved
        ' settings. The settings assigned in this test process cannot reach it.
        Dim start As New ProcessStartInfo("mono", $"""{Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PelroRex.exe")}"" 701 Rechnung.html auftrag") With {.UseShellExecute = False}
        start.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Using programm As Process = Process.Start(start)
            Try
                Assert.True(Fenster("Einstellungen fehlen"), "the settings error should show")
            Finally
                ' Kill runs in Finally so that an open window never outlives the test.
                If Not programm.HasExited Then programm.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PlaceholdersAreFilledFromTheRowOfTheKind()
        Dim mail As New Mail
        ' Only the kind argument, "adressen", matters here; it selects the table whose row fills
        ' the placeholders. The back-quoted column `E-Mail` is NULL for 503, so it reads "[leer]".
        Fehlerbehandlung.CommandLineArgs = Array.AsReadOnly({"503", "x.html", "adressen"})
        Assert.Equal("K-503 hat [leer]", mail.ReplaceTextbausteine("___adressen.nummer___ hat ___adressen.`E-Mail`___", "503"))
        ' "5O3" contains a letter O and matches no row, and neither does 999. Both give Nothing.
        Assert.Null(mail.ReplaceTextbausteine("___adressen.nummer___", "5O3"))
        Assert.Null(mail.ReplaceTextbausteine("___adressen.nummer___", "999"))
        ' Text without placeholders comes back unchanged even when the id has no row.
        Assert.Equal("ohne Platzhalter", mail.ReplaceTextbausteine("ohne Platzhalter", "999"))
    End Sub

    <Fact>
    Public Sub AttachmentsAreTheExistingFilesAfterTheMarker()
        ' GetTempFileName creates the file, so it exists. Of the lines after "#-#", the existing
        ' path is kept and the ".fehlt" path is dropped.
        Dim vorhanden As String = Path.GetTempFileName()
        Dim text As String = String.Join(vbCrLf, {"Text", "#-#", vorhanden, vorhanden & ".fehlt"})
        Assert.Equal({vorhanden}, Mail.ReplaceAnhangBausteine(text))
        ' Without the marker the result is Nothing, not an empty array.
        Assert.Null(Mail.ReplaceAnhangBausteine("Text ohne Anhang"))
    End Sub

    <Fact>
    Public Sub SendMailGoesToEveryRecipientOnce()
        Dim mail As New Mail
        ' The duplicate a@ is expected once in the envelope and once in the To header. Nothing is
        ' passed for attachments. Everything after "#-#", here "weg", must be cut from the body.
        mail.SendMail("127.0.0.1", "absender@example.com", {"a@example.com", "b@example.com", "a@example.com"}, "Betreff",
                      "<p>Inhalt</p><p>#-#</p><p>weg</p>", Nothing, {"c@example.com"}, {"d@example.com"})

        Dim empfangen As EmpfangeneMail = Assert.Single(empfaenger.Mails)
        Assert.Equal({"a@example.com", "b@example.com", "c@example.com", "d@example.com"}, empfangen.Empfaenger)
        Assert.Contains("To: a@example.com, b@example.com", empfangen.Text)
        Assert.Contains("<p>Inhalt</p>", empfangen.Text)
        Assert.DoesNotContain("weg", empfangen.Text)
    End Sub

End Class
