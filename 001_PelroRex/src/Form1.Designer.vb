<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSmtpServer = New DevExpress.XtraEditors.TextEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtAbsender = New DevExpress.XtraEditors.TextEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSmtpUsername = New DevExpress.XtraEditors.TextEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSmtpPassword = New DevExpress.XtraEditors.TextEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtVorschauMailAdresse = New DevExpress.XtraEditors.TextEdit()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMandant = New DevExpress.XtraEditors.TextEdit()
        Me.chkSsl = New System.Windows.Forms.CheckBox()
        Me.btnSpeichern = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtConnectionstring = New DevExpress.XtraEditors.TextEdit()
        Me.btnDatenbankEinlesen = New System.Windows.Forms.Button()
        Me.btnVerbindungTesten = New System.Windows.Forms.Button()
        Me.tsArt = New DevExpress.XtraEditors.ToggleSwitch()
        Me.btnNeueVorlage = New System.Windows.Forms.Button()
        Me.lstVorlagen = New DevExpress.XtraEditors.ListBoxControl()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtBetreff = New DevExpress.XtraEditors.TextEdit()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnParameter = New DevExpress.XtraEditors.ButtonEdit()
        Me.RichEditControl1 = New DevExpress.XtraRichEdit.RichEditControl()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "SMTP-Server:"
        '
        'txtSmtpServer
        '
        Me.txtSmtpServer.Location = New System.Drawing.Point(120, 12)
        Me.txtSmtpServer.Name = "txtSmtpServer"
        Me.txtSmtpServer.Size = New System.Drawing.Size(240, 20)
        Me.txtSmtpServer.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Absender:"
        '
        'txtAbsender
        '
        Me.txtAbsender.Location = New System.Drawing.Point(120, 38)
        Me.txtAbsender.Name = "txtAbsender"
        Me.txtAbsender.Size = New System.Drawing.Size(240, 20)
        Me.txtAbsender.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "SMTP-Benutzer:"
        '
        'txtSmtpUsername
        '
        Me.txtSmtpUsername.Location = New System.Drawing.Point(120, 64)
        Me.txtSmtpUsername.Name = "txtSmtpUsername"
        Me.txtSmtpUsername.Size = New System.Drawing.Size(240, 20)
        Me.txtSmtpUsername.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "SMTP-Passwort:"
        '
        'txtSmtpPassword
        '
        Me.txtSmtpPassword.PasswordChar = "*"c
        Me.txtSmtpPassword.Location = New System.Drawing.Point(120, 90)
        Me.txtSmtpPassword.Name = "txtSmtpPassword"
        Me.txtSmtpPassword.Size = New System.Drawing.Size(240, 20)
        Me.txtSmtpPassword.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Vorschau-Adresse:"
        '
        'txtVorschauMailAdresse
        '
        Me.txtVorschauMailAdresse.Location = New System.Drawing.Point(120, 116)
        Me.txtVorschauMailAdresse.Name = "txtVorschauMailAdresse"
        Me.txtVorschauMailAdresse.Size = New System.Drawing.Size(240, 20)
        Me.txtVorschauMailAdresse.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Mandant:"
        '
        'txtMandant
        '
        Me.txtMandant.Location = New System.Drawing.Point(120, 142)
        Me.txtMandant.Name = "txtMandant"
        Me.txtMandant.Size = New System.Drawing.Size(240, 20)
        Me.txtMandant.TabIndex = 11
        '
        'chkSsl
        '
        Me.chkSsl.Location = New System.Drawing.Point(120, 168)
        Me.chkSsl.Name = "chkSsl"
        Me.chkSsl.Size = New System.Drawing.Size(240, 20)
        Me.chkSsl.TabIndex = 12
        Me.chkSsl.Text = "SSL"
        Me.chkSsl.UseVisualStyleBackColor = True
        '
        'btnSpeichern
        '
        Me.btnSpeichern.Location = New System.Drawing.Point(120, 194)
        Me.btnSpeichern.Name = "btnSpeichern"
        Me.btnSpeichern.Size = New System.Drawing.Size(240, 26)
        Me.btnSpeichern.TabIndex = 13
        Me.btnSpeichern.Text = "Einstellungen speichern"
        Me.btnSpeichern.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(380, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Datenbank:"
        '
        'txtConnectionstring
        '
        Me.txtConnectionstring.ReadOnly = True
        Me.txtConnectionstring.Location = New System.Drawing.Point(380, 32)
        Me.txtConnectionstring.Name = "txtConnectionstring"
        Me.txtConnectionstring.Size = New System.Drawing.Size(308, 20)
        Me.txtConnectionstring.TabIndex = 15
        '
        'btnDatenbankEinlesen
        '
        Me.btnDatenbankEinlesen.Location = New System.Drawing.Point(380, 58)
        Me.btnDatenbankEinlesen.Name = "btnDatenbankEinlesen"
        Me.btnDatenbankEinlesen.Size = New System.Drawing.Size(150, 26)
        Me.btnDatenbankEinlesen.TabIndex = 16
        Me.btnDatenbankEinlesen.Text = "Verbindung einlesen"
        Me.btnDatenbankEinlesen.UseVisualStyleBackColor = True
        '
        'btnVerbindungTesten
        '
        Me.btnVerbindungTesten.Location = New System.Drawing.Point(538, 58)
        Me.btnVerbindungTesten.Name = "btnVerbindungTesten"
        Me.btnVerbindungTesten.Size = New System.Drawing.Size(150, 26)
        Me.btnVerbindungTesten.TabIndex = 17
        Me.btnVerbindungTesten.Text = "Verbindung testen"
        Me.btnVerbindungTesten.UseVisualStyleBackColor = True
        '
        'tsArt
        '
        Me.tsArt.Location = New System.Drawing.Point(12, 236)
        Me.tsArt.Name = "tsArt"
        Me.tsArt.Size = New System.Drawing.Size(200, 20)
        Me.tsArt.TabIndex = 18
        Me.tsArt.Text = "Adressen"
        Me.tsArt.UseVisualStyleBackColor = True
        '
        'btnNeueVorlage
        '
        Me.btnNeueVorlage.Location = New System.Drawing.Point(12, 262)
        Me.btnNeueVorlage.Name = "btnNeueVorlage"
        Me.btnNeueVorlage.Size = New System.Drawing.Size(200, 26)
        Me.btnNeueVorlage.TabIndex = 19
        Me.btnNeueVorlage.Text = "Neue Vorlage"
        Me.btnNeueVorlage.UseVisualStyleBackColor = True
        '
        'lstVorlagen
        '
        Me.lstVorlagen.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left, System.Windows.Forms.AnchorStyles)
        Me.lstVorlagen.Location = New System.Drawing.Point(12, 294)
        Me.lstVorlagen.Name = "lstVorlagen"
        Me.lstVorlagen.Size = New System.Drawing.Size(200, 294)
        Me.lstVorlagen.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(220, 239)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Betreff:"
        '
        'txtBetreff
        '
        Me.txtBetreff.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtBetreff.Location = New System.Drawing.Point(290, 236)
        Me.txtBetreff.Name = "txtBetreff"
        Me.txtBetreff.Size = New System.Drawing.Size(398, 20)
        Me.txtBetreff.TabIndex = 22
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(220, 265)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "Aufruf:"
        '
        'btnParameter
        '
        Me.btnParameter.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.btnParameter.Location = New System.Drawing.Point(290, 262)
        Me.btnParameter.Name = "btnParameter"
        Me.btnParameter.Size = New System.Drawing.Size(398, 20)
        Me.btnParameter.TabIndex = 24
        '
        'RichEditControl1
        '
        Me.RichEditControl1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichEditControl1.Location = New System.Drawing.Point(220, 294)
        Me.RichEditControl1.Name = "RichEditControl1"
        Me.RichEditControl1.Size = New System.Drawing.Size(468, 294)
        Me.RichEditControl1.TabIndex = 25
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 600)
        Me.Controls.Add(Me.RichEditControl1)
        Me.Controls.Add(Me.btnParameter)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtBetreff)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lstVorlagen)
        Me.Controls.Add(Me.btnNeueVorlage)
        Me.Controls.Add(Me.tsArt)
        Me.Controls.Add(Me.btnVerbindungTesten)
        Me.Controls.Add(Me.btnDatenbankEinlesen)
        Me.Controls.Add(Me.txtConnectionstring)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnSpeichern)
        Me.Controls.Add(Me.chkSsl)
        Me.Controls.Add(Me.txtMandant)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtVorschauMailAdresse)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtSmtpPassword)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtSmtpUsername)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtAbsender)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSmtpServer)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SYRINEX-Mailer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSmtpServer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAbsender As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSmtpUsername As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSmtpPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtVorschauMailAdresse As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMandant As DevExpress.XtraEditors.TextEdit
    Friend WithEvents chkSsl As System.Windows.Forms.CheckBox
    Friend WithEvents btnSpeichern As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtConnectionstring As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btnDatenbankEinlesen As System.Windows.Forms.Button
    Friend WithEvents btnVerbindungTesten As System.Windows.Forms.Button
    Friend WithEvents tsArt As DevExpress.XtraEditors.ToggleSwitch
    Friend WithEvents btnNeueVorlage As System.Windows.Forms.Button
    Friend WithEvents lstVorlagen As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtBetreff As DevExpress.XtraEditors.TextEdit
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnParameter As DevExpress.XtraEditors.ButtonEdit
    Friend WithEvents RichEditControl1 As DevExpress.XtraRichEdit.RichEditControl
End Class
