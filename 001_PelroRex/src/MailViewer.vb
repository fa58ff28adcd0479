' This form loads an HTML mail template chosen by command-line arguments into a rich-edit control
' and passes it through email.ReplaceTextbausteine. It moves the first text line into the subject
' box, reads attachment paths from the text and fills sender, recipient and attachment tokens for
' editing. The send button exports the edited document to HTML with its images, runs the same
' replacement again and hands everything to email.SendMail. Anhangliste holds attachment paths:
' the constructor fills it, AddToken adds to it, and sending reads it. The result is written to
' MailInfo.info in the startup folder, as "0,OK" or "1,FAIL".
Imports System.IO
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors
Imports log4net.Config

Partial Public Class MailViewer
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    Friend WithEvents RichEditControl1 As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents TokenAnhang As DevExpress.XtraEditors.TokenEdit
    Friend WithEvents TokenVon As DevExpress.XtraEditors.TokenEdit
    Friend WithEvents TokenAn As DevExpress.XtraEditors.TokenEdit
    Friend WithEvents TokenBcc As DevExpress.XtraEditors.TokenEdit
    Friend WithEvents TokenCC As DevExpress.XtraEditors.TokenEdit
    Friend WithEvents txtBetreff As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlGroup4 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SimpleSeparator1 As DevExpress.XtraLayout.SimpleSeparator
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem

    Private email As New Mail

    Private MailRegex As New Regex("^[-a-z0-9!#$%&'*+/=?^_`{|}~]+(?:\.[-a-z0-9!#$%&'*+/=?^_`{|}~]+)*@(?:[a-z0-9]([-a-z0-9]{0,61}[a-z0-9])?\.)*(?:aero|arpa|asia|biz|cat|com|coop|edu|gov|info|int|jobs|mil|mobi|museum|name|net|org|pro|tel|travel|[a-z][a-z])$", RegexOptions.Compiled Or RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Holds full file paths, while the attachment token shows only file names, so this list, not
    ''' the token, supplies the files that are sent.
    ''' </summary>
    Private Anhangliste As New List(Of String)

    Private kundennummer As String = String.Empty

    ''' <summary>
    ''' Field initializers run in declaration order before the constructor body, so kundennummer is
    ''' already String.Empty here. Fewer than three command-line arguments make the index throw
    ''' while the form is constructed.
    ''' </summary>
    Private empfaengerMail = Business.HoleEmailEmpfaenger(Trim(Fehlerbehandlung.CommandLineArgs(0)), Fehlerbehandlung.CommandLineArgs(2), kundennummer)

    Protected Overrides ReadOnly Property ShowMode As DevExpress.XtraEditors.FormShowMode
        Get
            Return FormShowMode.AfterInitialization
        End Get
    End Property

    Public Sub New()
        log.Debug("mailviewer wird initialisiert.")
        ' Loads the log4net settings from the application configuration.
        XmlConfigurator.Configure()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Dim Filelocation = Path.Combine(Application.StartupPath, "Vorlagen", CommandLineArgs(2), CommandLineArgs(1))

        log.Debug("Mail wird geladen.")

        ' The template path is StartupPath\Vorlagen\<argument 2>\<argument 1>; arguments {"4711",
        ' "brief.htm", "de"} give Vorlagen\de\brief.htm.
        OpenFile(Filelocation, RichEditControl1)

        log.Debug("Textbausteine werden replaced.")

        Dim replacedText = email.ReplaceTextbausteine(RichEditControl1.HtmlText, CommandLineArgs(0))

        ' An empty replacement result takes the branch that reports no database entries for the ID
        ' and ends the program.
        If Not String.IsNullOrEmpty(replacedText) Then

            RichEditControl1.HtmlText = replacedText

            log.Debug("Betrefftext wird gesetzt.")

            ' Runs after the replaced HTML is assigned, so the subject holds replaced values, and
            ' before the attachment scan and the "#-#" cut.
            SetBetreffText()

            Try
                log.Debug("Anhänge werden gesetzt.")
                ' Replaces the whole list; if reading fails the error is logged, the list stays as
                ' it was, and loading continues.
                Me.Anhangliste = Mail.ReplaceAnhangBausteine(RichEditControl1.Text).ToList()
            Catch ex As Exception
                log.Error($"Fehler beim setzten der Anhänge. Fehler:{ex.Message}")
            End Try

            Try
                ' Cuts everything from the first "#-#" to the end. This must run after the
                ' attachments are read above. If there is no marker, IndexOf returns -1, Substring
                ' throws and the text stays unchanged.
                RichEditControl1.HtmlText = RichEditControl1.HtmlText.Replace(RichEditControl1.HtmlText.Substring(RichEditControl1.HtmlText.IndexOf("#-#")), "")
            Catch ex As Exception

            End Try

            log.Debug("Absender und Empfänger werden gesetzt.")

            Try
                AddToken(My.Settings.absender, TokenVon)
                ' The argument "vorschau" anywhere on the command line sends to the configured
                ' preview address instead of the recipient from the database.
                If CommandLineArgs.Contains("vorschau") Then
                    empfaengerMail = My.Settings.vorschauMailAdresse
                End If
                AddToken(empfaengerMail, TokenAn)
            Catch ex As Exception
                log.Error($"Fehler beim setzten des Absenders/Empfängers. Fehler:{ex.Message}")
            End Try

            log.Debug("Anhänge werden geparst.")

            ' Each path is already in Anhangliste, so WriteFileToAnhangListe's duplicate check
            ' keeps it from being added twice.
            For Each anhang As String In Anhangliste
                AddToken(anhang, TokenAnhang, True)
            Next

            log.Debug("MailViewer wird geöffnet.")
        Else
            ' The failure status is written before the message box; End then stops the process at
            ' once.
            File.WriteAllText(Path.Combine(Application.StartupPath, "MailInfo.info"), "1,FAIL")
            MessageBox.Show("Unter dieser ID wurden keine Datenbankeinträge gefunden. Anwendung wird geschlossen.", "Keine DB-Daten gefunden", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            End
        End If
    End Sub


    Private Sub BtnSendMail_Click(sender As Object, e As EventArgs) Handles BtnSendMail.Click
        ' Recipient, sender, subject and body must be filled; CC and BCC may stay empty and then
        ' give empty arrays.
        If Not String.IsNullOrEmpty(TokenAn.EditValue) AndAlso Not String.IsNullOrEmpty(TokenVon.EditValue) AndAlso Not String.IsNullOrEmpty(txtBetreff.Text) AndAlso Not String.IsNullOrEmpty(RichEditControl1.HtmlText) Then

            Dim allEmpfaengerArr As String() = TokenAn.EditValue.ToString().Split(TokenAn.Properties.EditValueSeparatorChar)

            Dim allCCArr As String() = New String() {}

            Dim allBCCArr As String() = New String() {}

            If Not TokenCC.EditValue Is Nothing Then
                allCCArr = TokenCC.EditValue.ToString().Split(TokenCC.Properties.EditValueSeparatorChar)
            End If

            If Not TokenBcc.EditValue Is Nothing Then
                allBCCArr = TokenBcc.EditValue.ToString().Split(TokenBcc.Properties.EditValueSeparatorChar)
            End If

            Try

                Dim Bilder As New List(Of String)
                Dim MailHtmlText As String = ""


                Dim helper As New RichEditMailMessageExporter_MAPI(RichEditControl1, MailHtmlText, Bilder)

                ' After Export, the form reads the exporter's html and Anhänge back, and the
                ' images in Anhänge are passed to SendMail as the last argument.
                helper.Export()

                MailHtmlText = helper.html
                Bilder = helper.Anhänge


                Dim HTMLcontent As String = email.ReplaceTextbausteine(MailHtmlText, CommandLineArgs(0))

                ' Removes the subject followed by a line break, should it still be at the start of
                ' the exported body.
                HTMLcontent = HTMLcontent.Replace(txtBetreff.Text + vbNewLine, "")

                email.SendMail(My.Settings.smtpserver, TokenVon.EditValue, allEmpfaengerArr, txtBetreff.Text.Trim(), HTMLcontent, Anhangliste.ToArray(), allCCArr, allBCCArr, Bilder)

                log.Debug(String.Format("E-Mail erfolgreich versendet an : {0}.", String.Join(" , ", allEmpfaengerArr), vbNewLine))

                File.WriteAllText(Path.Combine(Application.StartupPath, "MailInfo.info"), "0,OK")

            Catch ex As Exception
                File.WriteAllText(Path.Combine(Application.StartupPath, "MailInfo.info"), "1,FAIL")
                log.Error(String.Format("E-Mail nicht versendet. Fehler beim Versenden der E-Mail!{1}{1}Fehler:{0}", ex.Message, vbNewLine))
            End Try
            log.Debug("MailViewer wird geschlossen.")
            ' The form closes after either outcome; only MailInfo.info tells success from failure.
            Me.Close()

        Else
            XtraMessageBox.Show("Es sind nicht alle relevanten Felder gefüllt. Bitte füllen Sie alle Felder aus.", "Nicht alle Felder befüllt", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub TokenVon_ValidateToken(sender As Object, e As DevExpress.XtraEditors.TokenEditValidateTokenEventArgs) Handles TokenVon.ValidateToken
        ' Typed tokens count only when their text matches MailRegex.
        e.IsValid = MailRegex.IsMatch(e.Description)
    End Sub

    Private Sub TokenAn_ValidateToken(sender As Object, e As DevExpress.XtraEditors.TokenEditValidateTokenEventArgs) Handles TokenAn.ValidateToken
        e.IsValid = MailRegex.IsMatch(e.Description)
    End Sub

    Private Sub TokenAnhang_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TokenAnhang.DragEnter
        e.Effect = System.Windows.Forms.DragDropEffects.Copy
    End Sub

    Private Sub RichEditControl1_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs)
        e.Effect = System.Windows.Forms.DragDropEffects.Copy
    End Sub

    Private Sub TokenAnhang_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TokenAnhang.DragDrop

        ' Only the first dropped file is added; other data than files gives no file list.
        Dim files As String() = e.Data.GetData(System.Windows.Forms.DataFormats.FileDrop, False)

        If files IsNot Nothing Then AddToken(files(0), TokenAnhang, True)

    End Sub

    Private Sub RichEditControl1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs)
        Dim files As String() = e.Data.GetData(System.Windows.Forms.DataFormats.FileDrop, False)

        If files IsNot Nothing Then AddToken(files(0), TokenAnhang)
    End Sub

    ''' <summary>
    ''' The first text line becomes the subject, and every place in the document where that text
    ''' occurs is deleted, not only the first line.
    ''' </summary>
    Private Sub SetBetreffText()
        With RichEditControl1
            Dim zeilen = .Text.Split(vbCrLf)
            For Each bereich As DevExpress.XtraRichEdit.API.Native.DocumentRange In .Document.FindAll(zeilen(0), DevExpress.XtraRichEdit.API.Native.SearchOptions.None)
                .Document.Delete(bereich)
            Next
            txtBetreff.Text = zeilen(0)
        End With
    End Sub

    ''' <summary>
    ''' Manual edit mode is set on each call. A first non-attachment value is set directly and also
    ''' gets ValidateTokens attached. Every later value, whatever isAnhang says, goes through
    ''' WriteFileToAnhangListe, so it is recorded in Anhangliste and appended as its file-name part
    ''' after the separator character.
    ''' </summary>
    Private Sub AddToken(Value As String, token As TokenEdit, Optional isAnhang As Boolean = False)
        With token
            .Properties.EditMode = DevExpress.XtraEditors.TokenEditMode.Manual
            If .EditValue Is Nothing Then
                If isAnhang Then
                    .EditValue = WriteFileToAnhangListe(Value)
                Else
                    AddHandler token.ValidateToken, AddressOf ValidateTokens
                    .EditValue = Value
                End If
            Else
                .EditValue = .EditValue.ToString & .Properties.EditValueSeparatorChar & WriteFileToAnhangListe(Value)
            End If
        End With
    End Sub

    Private Sub ValidateTokens(sender As Object, e As DevExpress.XtraEditors.TokenEditValidateTokenEventArgs)
        e.IsValid = MailRegex.IsMatch(e.Description)
    End Sub

    ''' <summary>
    ''' Wirft die Liste der Anhänge in die Liste.
    ''' </summary>
    ''' <param name="value">String value</param>
    ''' <returns>Den Dateinamen.</returns>
    Private Function WriteFileToAnhangListe(value As String) As String
        ' Returns only the file name for display, so "C:\a\x.pdf" shows as "x.pdf". The duplicate
        ' check compares full paths, so equal names from two folders are both kept.
        Dim filename = Path.GetFileName(value)
        If Not Anhangliste.Contains(value) Then
            Anhangliste.Add(value)
        End If
        Return filename
    End Function

    Private Sub TokenAnhang_ValidateToken(sender As Object, e As DevExpress.XtraEditors.TokenEditValidateTokenEventArgs) Handles TokenAnhang.ValidateToken
        ' A path with no file part, such as "C:\docs\", gives an empty name and the token is
        ' rejected.
        If String.IsNullOrEmpty(Path.GetFileName(e.Description)) Then
            e.IsValid = False
        Else
            e.IsValid = True
        End If
    End Sub

    Private Sub TokenCC_ValidateToken(sender As Object, e As DevExpress.XtraEditors.TokenEditValidateTokenEventArgs) Handles TokenCC.ValidateToken
        ' CC and BCC addresses are checked against the same pattern as sender and recipient.
        e.IsValid = MailRegex.IsMatch(e.Description)
    End Sub

    Private Sub TokenBcc_ValidateToken(sender As Object, e As DevExpress.XtraEditors.TokenEditValidateTokenEventArgs) Handles TokenBcc.ValidateToken
        e.IsValid = MailRegex.IsMatch(e.Description)
    End Sub

End Class
