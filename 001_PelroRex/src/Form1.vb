Imports System.IO
Imports DevExpress.XtraEditors

''' <summary>
''' Main window: the mailer's settings, its database connection and its templates.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' The connection string is shown but never read back from its box; only
    ''' btnDatenbankEinlesen_Click sets it. LadeVorlagen runs last so that the template list follows
    ''' the toggle as it was just set.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtSmtpServer.Text = My.Settings.smtpserver
        txtAbsender.Text = My.Settings.absender
        txtSmtpUsername.Text = My.Settings.SMTPUsername
        txtSmtpPassword.Text = My.Settings.SMTPPassword
        txtVorschauMailAdresse.Text = My.Settings.vorschauMailAdresse
        txtMandant.Text = CStr(My.Settings.Mandant)
        chkSsl.Checked = My.Settings.ssl
        txtConnectionstring.Text = My.Settings.db_Connectionstring
        LadeVorlagen()
    End Sub

    Private Sub btnSpeichern_Click(sender As Object, e As EventArgs) Handles btnSpeichern.Click
        My.Settings.smtpserver = txtSmtpServer.Text
        My.Settings.absender = txtAbsender.Text
        My.Settings.SMTPUsername = txtSmtpUsername.Text
        My.Settings.SMTPPassword = txtSmtpPassword.Text
        My.Settings.vorschauMailAdresse = txtVorschauMailAdresse.Text
        ' Val reads the leading number and CInt rounds it, so "12 Filiale" saves 12, "3.7" saves
        ' 4, and an empty or non-numeric box saves 0 instead of throwing.
        My.Settings.Mandant = CInt(Val(txtMandant.Text))
        My.Settings.ssl = chkSsl.Checked
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' AFSSOFTWARE.CON lies in the manager's folder, the folder above the mailer's.
    ''' </summary>
    Private Sub btnDatenbankEinlesen_Click(sender As Object, e As EventArgs) Handles btnDatenbankEinlesen.Click
        ' The parent of the exe's folder is searched, so an exe in ...\Manager\Mailer reads
        ' ...\Manager\AFSSOFTWARE.CON; the tests show the call also sets My.Settings.db_art.
        Dim verbindung As String = Business.GetSYRINEXManagerConnectionstring(Directory.GetParent(Application.StartupPath).FullName)
        ' Nothing leaves the saved setting and the box unchanged.
        If verbindung IsNot Nothing Then
            My.Settings.db_Connectionstring = verbindung
            My.Settings.Save()
            txtConnectionstring.Text = verbindung
        End If
    End Sub

    Private Sub btnVerbindungTesten_Click(sender As Object, e As EventArgs) Handles btnVerbindungTesten.Click
        ' The saved connection string and db_art are tested, not the box's text; only success
        ' shows a message here.
        If sql.SQLTestConnection(My.Settings.db_Connectionstring, My.Settings.db_art) Then
            XtraMessageBox.Show("Die Datenbankverbindung konnte hergestellt werden.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>On: adressen, off: auftrag, as GetCompleteParameter reads the switch.</summary>
    Private Function Vorlagenart() As String
        Return If(tsArt.IsOn, "adressen", "auftrag")
    End Function

    Private Sub LadeVorlagen()
        lstVorlagen.Items.Clear()
        ' Only .rtf and .html files of the selected kind's folder are listed, so switching the
        ' toggle or adding a template must call this again.
        lstVorlagen.Items.AddRange(Business.GetMailVorlagen(Vorlagenart(), {".rtf", ".html"}).ToArray())
    End Sub

    Private Sub tsArt_CheckedChanged(sender As Object, e As EventArgs) Handles tsArt.CheckedChanged
        LadeVorlagen()
    End Sub

    Private Sub btnNeueVorlage_Click(sender As Object, e As EventArgs) Handles btnNeueVorlage.Click
        Business.CreateNewMailVorlage(Vorlagenart(), "rtf")
        LadeVorlagen()
    End Sub

    Private Sub lstVorlagen_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstVorlagen.SelectedIndexChanged
        ' A list with no selection, as after LadeVorlagen clears it, opens nothing.
        If lstVorlagen.SelectedItem Is Nothing Then Return
        Business.OpenFile(Path.Combine(Application.StartupPath, "Vorlagen", Vorlagenart(), lstVorlagen.SelectedItem.ToString()), RichEditControl1, txtBetreff, lstVorlagen, btnParameter, tsArt)
    End Sub

End Class
