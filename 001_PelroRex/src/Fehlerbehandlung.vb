' Serves as the program's entry point and chooses a start mode from the command-line arguments:
' the main window, a one-off mail viewer, or a single-instance mail watcher. With more than two
' arguments, the stored settings must be filled in and a recipient must be found before anything
' mail-related opens. When the last argument is "auto" or "close", control passes to
' SingleInstanceController, so a later launch hands its arguments to the already running
' MailWatcher instead of opening a second window. SendeEmail sends one message through a
' caller-supplied Mail object using the stored SMTP server and sender.
Imports DevExpress.XtraEditors
Imports System.Threading
Imports Microsoft.VisualBasic.ApplicationServices

Public Module Fehlerbehandlung
    ''' <summary>
    ''' Module-wide logger that Main, SendeEmail and the error handler all use.
    ''' </summary>
    Public ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Filled once in Main and read afterwards when choosing the start mode.
    ''' </summary>
    Public CommandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)


    <STAThread>
    Sub Main()
        log4net.Config.XmlConfigurator.Configure()
        ' Registered before any form runs, so UI-thread exceptions from every start path reach the
        ' handler below.
        AddHandler Application.ThreadException, AddressOf GeneralErrorHandler

        'Upgrade Benutzerdaten, wenn noch nicht vorhanden
        If My.Settings.Update Then
            ' Upgrade copies user settings forward, and resetting the flag keeps this from running
            ' again while the flag stays false.
            My.Settings.Upgrade()
            My.Settings.Update = False
        End If

        CommandLineArgs = My.Application.CommandLineArgs
        log.Debug($"Übergebene Parameter:'{String.Join(",", CommandLineArgs.ToArray)}' ")
        'Zuerst Überprüfen, ob der Mailviewer aufgerufen wurde, dann wenn Kundennummer und Art übergeben wurde
        If CommandLineArgs.Count > 2 Then
            If Not String.IsNullOrEmpty(My.Settings.db_Connectionstring) AndAlso
                Not String.IsNullOrEmpty(My.Settings.db_art) AndAlso
                Not String.IsNullOrEmpty(My.Settings.absender) AndAlso
                Not String.IsNullOrEmpty(CStr(My.Settings.Mandant)) AndAlso
                Not String.IsNullOrEmpty(My.Settings.SMTPPassword) AndAlso
                Not String.IsNullOrEmpty(My.Settings.SMTPUsername) AndAlso
                Not String.IsNullOrEmpty(My.Settings.smtpserver) AndAlso
                Not String.IsNullOrEmpty(My.Settings.db_art) Then
                Dim customernumber As String = ""
                Dim email As String
                ' "vorschau" may appear at any position and replaces the customer lookup with the
                ' stored preview address, leaving customernumber empty.
                If CommandLineArgs.Contains("vorschau") Then
                    email = My.Settings.vorschauMailAdresse
                Else
                    email = Business.HoleEmailEmpfaenger(CInt(CommandLineArgs(0)), CommandLineArgs(2), customernumber)
                End If

                log.Debug("E-Mail-Adresse ist " & email)
                log.Debug("Kundennummer ist " & customernumber)
                ' Without a recipient the process ends here, so no window appears.
                If String.IsNullOrEmpty(email) Then
                    log.Debug($"Email nicht versendet. Kunde #{customernumber} besitzt keine E-Mail Adresse!")
                    Application.Exit()
                    End
                End If
                ' Only the last argument is checked, so arguments "7 a b auto" take this path.
                If CommandLineArgs.Last = "auto" Or CommandLineArgs.Last = "close" Then
                    Dim controller As New SingleInstanceController
                    controller.Run(CommandLineArgs.ToArray)
                    Return
                Else
                    log.Debug("Mailviewer wird gestartet!")
                    Dim mailViewer As New MailViewer
                    mailViewer.ShowDialog()
                    Return
                End If
            Else
                log.Debug("Einstellungen nicht vollständig.")
                XtraMessageBox.Show("Die Einstellungen sind nicht vollständig. Bitte überprüfen Sie Ihre Einstellungen und ergänzen diese vollständig!", "Einstellungen fehlen", MessageBoxButtons.OK, MessageBoxIcon.Error)
                log.Debug("Lade Hauptfenster.")
                Application.Run(New Form1)
                Return
            End If
        ElseIf CommandLineArgs.Count > 0 Then

            ' One or two arguments only matter when the last one is "close", which goes to the
            ' running instance.
            If CommandLineArgs.Last = "close" Then
                Dim controller As New SingleInstanceController
                controller.Run(CommandLineArgs.ToArray)
                Return
            Else
                log.Debug("Lade Hauptfenster.")
                Application.Run(New Form1)
            End If
        ElseIf CommandLineArgs.Count = 0 Then
            log.Debug("Lade Hauptfenster.")
            Application.Run(New Form1)
        End If

    End Sub

    ''' <summary>
    ''' Returns 1 on success and rethrows any failure to the caller; only the first subject entry is
    ''' used.
    ''' </summary>
    Public Function SendeEmail(kundennummer As String, mail As String, email As Mail, inhalt As String, betreff As String(), anhang As String(), Optional visuals As List(Of String) = Nothing) As Integer
        Try
            log.Debug("E-Mail wird versendet.")
            If mail.Contains(";") Then
                Dim email_empfaenger As String() = mail.Split(";"c).Where(Function(x) x.Trim <> "").ToArray
                email.SendMail(My.Settings.smtpserver, My.Settings.absender, email_empfaenger, betreff(0), inhalt, anhang, Nothing, Nothing, visuals)
            Else
                email.SendMail(My.Settings.smtpserver, My.Settings.absender, {mail}, betreff(0), inhalt, anhang, Nothing, Nothing, visuals)
            End If

            log.Debug(String.Format("E-Mail erfolgreich an '{1}' versendet.", kundennummer, mail, vbCrLf))
            Return 1
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Private Sub GeneralErrorHandler(sender As Object, e As ThreadExceptionEventArgs)
        ' A last chance logging for any unhandled exceptions.  This should
        ' never happen.
        log.Error("UNERWARTETER ANWENDDUNGSFEHLER. Die Anwendung wird geschlossen.", e.Exception)

        ' Don't allow the user to continue running the program after an unhandled exception
        Application.Exit()
    End Sub
    ''' <summary>
    ''' IsSingleInstance makes a second launch raise StartupNextInstance in the first process rather
    ''' than creating another main form.
    ''' </summary>
    Public Class SingleInstanceController
        Inherits WindowsFormsApplicationBase

        Public Sub New()
            Me.IsSingleInstance = True
        End Sub

        Private Sub SingleInstanceController_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            ' A later launch ending in "close" ends the running process.
            If e.CommandLine.Last = "close" Then
                Application.Exit()
                End
            End If
            ' The new arguments are handed to the existing watcher, which then sends the mail.
            Dim form As MailWatcher = TryCast(Me.MainForm, MailWatcher)
            form.commandLineArgs = e.CommandLine.ToArray
            form.sendMail()
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            ' The first launch's arguments seed the watcher.
            Me.MainForm = New MailWatcher(Me.CommandLineArgs.ToArray)
        End Sub
    End Class


End Module
