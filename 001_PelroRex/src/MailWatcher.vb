Imports System.IO
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native

''' <summary>
''' The main form of SingleInstanceController: sends the mail of its own start and of every later
''' start that is handed to it, without a window, and stays open (minimized) until "close".
''' </summary>
Public Class MailWatcher
    Inherits Form

    Public commandLineArgs As String()

    Private ReadOnly email As New Mail

    Private ReadOnly RichEditControl1 As New RichEditControl

    Public Sub New(args As String())
        commandLineArgs = args
        Text = Application.ProductName
        ShowInTaskbar = False
        WindowState = FormWindowState.Minimized
    End Sub

    Private Sub MailWatcher_Load(sender As Object, e As EventArgs) Handles Me.Load
        If commandLineArgs.Last = "close" Then
            BeginInvoke(New MethodInvoker(AddressOf Close))
        Else
            sendMail()
        End If
    End Sub

    ''' <summary>
    ''' Does without a window what MailViewer and its send button do, for commandLineArgs; the result
    ''' goes to MailInfo.info beside the exe.
    ''' </summary>
    Public Sub sendMail()
        Dim mailInfo As String = Path.Combine(Application.StartupPath, "MailInfo.info")
        Try
            Fehlerbehandlung.CommandLineArgs = Array.AsReadOnly(commandLineArgs)
            Dim kundennummer As String = ""
            Dim empfaenger As String
            If commandLineArgs.Contains("vorschau") Then
                empfaenger = My.Settings.vorschauMailAdresse
            Else
                empfaenger = Business.HoleEmailEmpfaenger(CInt(commandLineArgs(0)), commandLineArgs(2), kundennummer)
            End If
            If String.IsNullOrEmpty(empfaenger) Then
                log.Debug($"Email nicht versendet. Kunde #{kundennummer} besitzt keine E-Mail Adresse!")
                Return
            End If

            OpenFile(Path.Combine(Application.StartupPath, "Vorlagen", commandLineArgs(2), commandLineArgs(1)), RichEditControl1)
            Dim replacedText As String = email.ReplaceTextbausteine(RichEditControl1.HtmlText, commandLineArgs(0))
            If String.IsNullOrEmpty(replacedText) Then
                log.Debug($"Email nicht versendet. Unter der ID '{commandLineArgs(0)}' wurden keine Datenbankeinträge gefunden.")
                File.WriteAllText(mailInfo, "1,FAIL")
                Return
            End If
            RichEditControl1.HtmlText = replacedText

            ' The first line is the subject and leaves the body, as in MailViewer.
            Dim betreff As String = RichEditControl1.Text.Split(vbCr)(0)
            For Each bereich As DocumentRange In RichEditControl1.Document.FindAll(betreff, SearchOptions.None)
                RichEditControl1.Document.Delete(bereich)
            Next
            Dim anhaenge As String() = Mail.ReplaceAnhangBausteine(RichEditControl1.Text)
            Dim html As String = RichEditControl1.HtmlText
            If html.Contains("#-#") Then RichEditControl1.HtmlText = html.Substring(0, html.IndexOf("#-#"))

            Dim exporter As New RichEditMailMessageExporter_MAPI(RichEditControl1, "", New List(Of String))
            exporter.Export()
            SendeEmail(kundennummer, empfaenger, email, exporter.html, {betreff}, anhaenge, exporter.Anhänge)
            File.WriteAllText(mailInfo, "0,OK")
        Catch ex As Exception
            log.Error($"E-Mail nicht versendet. Fehler:{ex.Message}", ex)
            File.WriteAllText(mailInfo, "1,FAIL")
        End Try
    End Sub

End Class
