<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MailViewer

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
        Me.RichEditControl1 = New DevExpress.XtraRichEdit.RichEditControl()
        Me.BtnSendMail = New DevExpress.XtraEditors.SimpleButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TokenVon = New DevExpress.XtraEditors.TokenEdit()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TokenAn = New DevExpress.XtraEditors.TokenEdit()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TokenCC = New DevExpress.XtraEditors.TokenEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TokenBcc = New DevExpress.XtraEditors.TokenEdit()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtBetreff = New DevExpress.XtraEditors.TextEdit()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TokenAnhang = New DevExpress.XtraEditors.TokenEdit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Von:"
        '
        'TokenVon
        '
        Me.TokenVon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TokenVon.Location = New System.Drawing.Point(80, 12)
        Me.TokenVon.Name = "TokenVon"
        Me.TokenVon.Size = New System.Drawing.Size(608, 20)
        Me.TokenVon.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "An:"
        '
        'TokenAn
        '
        Me.TokenAn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TokenAn.Location = New System.Drawing.Point(80, 38)
        Me.TokenAn.Name = "TokenAn"
        Me.TokenAn.Size = New System.Drawing.Size(608, 20)
        Me.TokenAn.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "CC:"
        '
        'TokenCC
        '
        Me.TokenCC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TokenCC.Location = New System.Drawing.Point(80, 64)
        Me.TokenCC.Name = "TokenCC"
        Me.TokenCC.Size = New System.Drawing.Size(608, 20)
        Me.TokenCC.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "BCC:"
        '
        'TokenBcc
        '
        Me.TokenBcc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TokenBcc.Location = New System.Drawing.Point(80, 90)
        Me.TokenBcc.Name = "TokenBcc"
        Me.TokenBcc.Size = New System.Drawing.Size(608, 20)
        Me.TokenBcc.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 119)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Betreff:"
        '
        'txtBetreff
        '
        Me.txtBetreff.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBetreff.Location = New System.Drawing.Point(80, 116)
        Me.txtBetreff.Name = "txtBetreff"
        Me.txtBetreff.Size = New System.Drawing.Size(608, 20)
        Me.txtBetreff.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 145)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Anhang:"
        '
        'TokenAnhang
        '
        Me.TokenAnhang.AllowDrop = True
        Me.TokenAnhang.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TokenAnhang.Location = New System.Drawing.Point(80, 142)
        Me.TokenAnhang.Name = "TokenAnhang"
        Me.TokenAnhang.Size = New System.Drawing.Size(608, 20)
        Me.TokenAnhang.TabIndex = 11
        '
        'RichEditControl1
        '
        Me.RichEditControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichEditControl1.Location = New System.Drawing.Point(12, 170)
        Me.RichEditControl1.Name = "RichEditControl1"
        Me.RichEditControl1.Size = New System.Drawing.Size(676, 340)
        Me.RichEditControl1.TabIndex = 12
        '
        'BtnSendMail
        '
        Me.BtnSendMail.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSendMail.Location = New System.Drawing.Point(588, 520)
        Me.BtnSendMail.Name = "BtnSendMail"
        Me.BtnSendMail.Size = New System.Drawing.Size(100, 28)
        Me.BtnSendMail.TabIndex = 13
        Me.BtnSendMail.Text = "Senden"
        Me.BtnSendMail.UseVisualStyleBackColor = True
        '
        'MailViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 560)
        Me.Controls.Add(Me.BtnSendMail)
        Me.Controls.Add(Me.RichEditControl1)
        Me.Controls.Add(Me.TokenVon)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TokenAn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TokenCC)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TokenBcc)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtBetreff)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TokenAnhang)
        Me.Controls.Add(Me.Label6)
        Me.Name = "MailViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "E-Mail"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnSendMail As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
