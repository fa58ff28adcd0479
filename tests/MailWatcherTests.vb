''' <summary>Automatic sending: MailWatcher as SingleInstanceController creates and calls it.</summary>
Public Class MailWatcherTests
    Implements IDisposable

    ''' <summary>
    ''' A new receiver is made for each test instance, and Dispose frees port 2525 for the next one.
    ''' </summary>
    Private ReadOnly empfaenger As New SmtpEmpfaenger

    Public Sub New()
        EinstellungenSetzen()
        TestdatenAnlegen()
        ' Auto.html's first paragraph holds ___auftrag.auftrag___, so the expected subject is
        ' "Auftrag 701".
        Vorlage("auftrag", "Auto.html", "<p>Auftrag ___auftrag.auftrag___</p><p>Ihr Auftrag ___adressen.nummer___</p><p>#-#</p>")
        Vorlage("adressen", "Gruss.html", "<p>Hallo ___adressen.nummer___</p><p>Viele Gruesse</p>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        empfaenger.Dispose()
    End Sub

    <Fact>
    Public Sub SendsOwnMailAndEachLaterOne()
        ' With "auto", showing the watcher is expected to send the mail for its own arguments and
        ' write MailInfo.info before Show returns.
        Using watcher As New MailWatcher({"701", "Auto.html", "auftrag", "auto"})
            watcher.Show()
            Assert.Equal("0,OK", MailInfo())
            ' This mimics a later program start: new arguments are set and sendMail is called on
            ' the running watcher, which must stay visible.
            watcher.commandLineArgs = {"502", "Gruss.html", "adressen", "auto"}
            watcher.sendMail()
            Assert.True(watcher.Visible, "the watcher stays open for later starts")
        End Using

        Assert.Equal("0,OK", MailInfo())
        Dim mails As EmpfangeneMail() = empfaenger.Mails.ToArray()
        Assert.Equal(2, mails.Length)
        Assert.Equal({"kunde501@example.com"}, mails(0).Empfaenger)
        Assert.Contains("Subject: Auftrag 701", mails(0).Text)
        Assert.Contains("<p>Ihr Auftrag K-501</p>", mails(0).Text)
        Assert.DoesNotContain("#-#", mails(0).Text)
        Assert.Equal({"kunde502@example.com"}, mails(1).Empfaenger)
        Assert.Contains("Subject: Hallo K-502", mails(1).Text)
        Assert.Contains("<p>Viele Gruesse</p>", mails(1).Text)
    End Sub

    <Fact>
    Public Sub IdWithoutRowFailsWithoutMail()
        ' Address 999 has no row, so the send is expected to fail with "1,FAIL" and enqueue
        ' nothing, even with "vorschau" given.
        Using watcher As New MailWatcher({"999", "Gruss.html", "adressen", "vorschau", "auto"})
            watcher.Show()
        End Using

        Assert.Equal("1,FAIL", MailInfo())
        Assert.Empty(empfaenger.Mails)
    End Sub

    <Fact>
    Public Sub LoneCloseEndsWithoutException()
        ' There is no Using here because a lone "close" is expected to make the form dispose
        ' itself once DoEvents pumps its queued messages.
        Dim watcher As New MailWatcher({"close"})
        watcher.Show()
        Application.DoEvents()
        Assert.True(watcher.IsDisposed)
    End Sub

End Class
