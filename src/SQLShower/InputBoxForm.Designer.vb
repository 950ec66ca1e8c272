Namespace SQLShower
    Partial Public Class InputBoxForm
        Inherits System.Windows.Forms.Form

        '注意 : 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更可能です。  
        'コード エディタを使用して変更しないでください。
        Private WithEvents lblMessage As System.Windows.Forms.Label
        Private WithEvents cmdOK As System.Windows.Forms.Button
        Private WithEvents txtInput As System.Windows.Forms.TextBox
        Private WithEvents cmdCancel As System.Windows.Forms.Button

        Private Sub InitializeComponent()
            Me.cmdCancel = New System.Windows.Forms.Button
            Me.txtInput = New System.Windows.Forms.TextBox
            Me.cmdOK = New System.Windows.Forms.Button
            Me.lblMessage = New System.Windows.Forms.Label
            Me.SuspendLayout()
            '
            'cmdCancel
            '
            Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdCancel.Location = New System.Drawing.Point(272, 72)
            Me.cmdCancel.Name = "cmdCancel"
            Me.cmdCancel.TabIndex = 3
            Me.cmdCancel.Text = "&Cancel"
            '
            'txtInput
            '
            Me.txtInput.Location = New System.Drawing.Point(16, 40)
            Me.txtInput.Name = "txtInput"
            Me.txtInput.Size = New System.Drawing.Size(336, 19)
            Me.txtInput.TabIndex = 1
            Me.txtInput.Text = ""
            '
            'cmdOK
            '
            Me.cmdOK.Location = New System.Drawing.Point(184, 72)
            Me.cmdOK.Name = "cmdOK"
            Me.cmdOK.Size = New System.Drawing.Size(75, 24)
            Me.cmdOK.TabIndex = 2
            Me.cmdOK.Text = "&OK"
            '
            'lblMessage
            '
            Me.lblMessage.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
            Me.lblMessage.Location = New System.Drawing.Point(16, 16)
            Me.lblMessage.Name = "lblMessage"
            Me.lblMessage.Size = New System.Drawing.Size(336, 23)
            Me.lblMessage.TabIndex = 0
            Me.lblMessage.Text = "Message"
            '
            'frmInputBox
            '
            Me.AcceptButton = Me.cmdOK
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.CancelButton = Me.cmdCancel
            Me.ClientSize = New System.Drawing.Size(368, 111)
            Me.Controls.Add(Me.cmdCancel)
            Me.Controls.Add(Me.cmdOK)
            Me.Controls.Add(Me.txtInput)
            Me.Controls.Add(Me.lblMessage)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmInputBox"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
