Namespace SQLShower
Partial Public Class AboutForm2
    Inherits System.Windows.Forms.Form

    'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更してください。  
    'コード エディタを使って変更しないでください。
    Private pnlAbout As System.Windows.Forms.Panel
    Private lblCopyright As System.Windows.Forms.Label
    Private lblDatabase As System.Windows.Forms.Label
    Private lblLicenseTo As System.Windows.Forms.Label
    Private cmdOK As System.Windows.Forms.Button
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutForm2))
        Me.pnlAbout = New System.Windows.Forms.Panel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.lblDatabase = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.lblLicenseTo = New System.Windows.Forms.Label
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.label1 = New System.Windows.Forms.Label
        Me.cmdRegist = New System.Windows.Forms.Button
        Me.lblDBName = New System.Windows.Forms.Label
        Me.label4 = New System.Windows.Forms.Label
        Me.pnlSoftName = New System.Windows.Forms.Panel
        Me.lblDB = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.label2 = New System.Windows.Forms.Label
        Me.label3 = New System.Windows.Forms.Label
        Me.pnlAbout.SuspendLayout()
        Me.pnlSoftName.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAbout
        '
        Me.pnlAbout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAbout.Controls.Add(Me.cmdOK)
        Me.pnlAbout.Controls.Add(Me.lblCopyright)
        Me.pnlAbout.Controls.Add(Me.cmdRegist)
        Me.pnlAbout.Controls.Add(Me.lblLicenseTo)
        Me.pnlAbout.Controls.Add(Me.label4)
        Me.pnlAbout.Location = New System.Drawing.Point(16, 144)
        Me.pnlAbout.Name = "pnlAbout"
        Me.pnlAbout.Size = New System.Drawing.Size(376, 64)
        Me.pnlAbout.TabIndex = 9
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Location = New System.Drawing.Point(296, 32)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 19
        Me.cmdOK.TabStop = False
        Me.cmdOK.Text = "OK"
        '
        'lblDatabase
        '
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World, CType(128, Byte))
        Me.lblDatabase.Location = New System.Drawing.Point(16, 96)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(55, 15)
        Me.lblDatabase.TabIndex = 17
        Me.lblDatabase.Text = "Database"
        '
        'lblCopyright
        '
        Me.lblCopyright.AutoSize = True
        Me.lblCopyright.Location = New System.Drawing.Point(0, 40)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(146, 15)
        Me.lblCopyright.TabIndex = 18
        Me.lblCopyright.Text = "Copyright (c) 2005 nordatra"
        '
        'lblLicenseTo
        '
        Me.lblLicenseTo.AutoSize = True
        Me.lblLicenseTo.Location = New System.Drawing.Point(0, 8)
        Me.lblLicenseTo.Name = "lblLicenseTo"
        Me.lblLicenseTo.Size = New System.Drawing.Size(18, 15)
        Me.lblLicenseTo.TabIndex = 16
        Me.lblLicenseTo.Text = "LT"
        Me.lblLicenseTo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.DimGray
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(8, 16)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(192, 16)
        Me.picLogo.TabIndex = 3
        Me.picLogo.TabStop = False
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(16, 144)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(0, 15)
        Me.label1.TabIndex = 7
        Me.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdRegist
        '
        Me.cmdRegist.Location = New System.Drawing.Point(72, 0)
        Me.cmdRegist.Name = "cmdRegist"
        Me.cmdRegist.Size = New System.Drawing.Size(112, 24)
        Me.cmdRegist.TabIndex = 17
        Me.cmdRegist.TabStop = False
        AddHandler Me.cmdRegist.Click, AddressOf cmdRegist_Click
        '
        'lblDBName
        '
        Me.lblDBName.AutoSize = True
        Me.lblDBName.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World, CType(128, Byte))
        Me.lblDBName.ForeColor = System.Drawing.Color.White
        Me.lblDBName.Location = New System.Drawing.Point(192, 16)
        Me.lblDBName.Name = "lblDBName"
        Me.lblDBName.Size = New System.Drawing.Size(20, 15)
        Me.lblDBName.TabIndex = 4
        Me.lblDBName.Text = "for"
        Me.lblDBName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World, CType(128, Byte))
        Me.label4.Location = New System.Drawing.Point(0, 0)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(0, 15)
        Me.label4.TabIndex = 6
        '
        'pnlSoftName
        '
        Me.pnlSoftName.BackColor = System.Drawing.Color.DimGray
        Me.pnlSoftName.Controls.Add(Me.lblDBName)
        Me.pnlSoftName.Controls.Add(Me.picLogo)
        Me.pnlSoftName.Location = New System.Drawing.Point(16, 16)
        Me.pnlSoftName.Name = "pnlSoftName"
        Me.pnlSoftName.Size = New System.Drawing.Size(376, 48)
        Me.pnlSoftName.TabIndex = 3
        '
        'lblDB
        '
        Me.lblDB.AutoSize = True
        Me.lblDB.Location = New System.Drawing.Point(16, 112)
        Me.lblDB.Name = "lblDB"
        Me.lblDB.Size = New System.Drawing.Size(82, 15)
        Me.lblDB.TabIndex = 18
        Me.lblDB.Text = "DB Information"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(16, 72)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(46, 15)
        Me.lblVersion.TabIndex = 4
        Me.lblVersion.Text = "Version:"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World, CType(128, Byte))
        Me.label2.Location = New System.Drawing.Point(0, 15)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(0, 15)
        Me.label2.TabIndex = 11
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World, CType(128, Byte))
        Me.label3.Location = New System.Drawing.Point(0, 0)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(0, 15)
        Me.label3.TabIndex = 10
        '
        'frmAbout
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(408, 207)
        Me.Controls.Add(Me.lblDB)
        Me.Controls.Add(Me.lblDatabase)
        Me.Controls.Add(Me.pnlAbout)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.pnlSoftName)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.pnlAbout.ResumeLayout(False)
        Me.pnlSoftName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private lblDB As System.Windows.Forms.Label
    Private label2 As System.Windows.Forms.Label
    Private lblVersion As System.Windows.Forms.Label
    Private label3 As System.Windows.Forms.Label
    Private picLogo As System.Windows.Forms.PictureBox
    Private label1 As System.Windows.Forms.Label
    Private cmdRegist As System.Windows.Forms.Button
    Private lblDBName As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private pnlSoftName As System.Windows.Forms.Panel

End Class
End Namespace
