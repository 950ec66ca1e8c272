Namespace SQLShower
''' <summary>
''' About dialog whose constructor fills every label from Program's shared state and a live server
''' query, then sizes the form around the query result.
''' </summary>
Public Class AboutForm2

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Try
            Dim coEng_Ver() As Byte = {&H4C, 0, &H69, 0, &H63, 0, &H65, 0, _
                                        &H6E, 0, &H73, 0, &H65, 0, &H64, 0, _
                                        &H20, 0, &H54, 0, &H6F, 0, &H20, 0}
            Dim r, g, b As Integer
            Dim w As Integer

            ' Program.Command is shared, so any later user of it sees this command text unless it
            ' sets its own; it must already be assigned, or the failure lands in the Catch below.
            Program.Command.CommandText = "select version();"

            r = 29
            g = 79
            b = 119
            '製品情報

            Me.Text = Me.ProductName & Program.ProductDescription & "について"

            lblVersion.Text = "Version: " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
            lblDBName.Text = Program.ProductDescription
            pnlSoftName.BackColor = Color.FromArgb(r, g, b)
            picLogo.BackColor = Color.FromArgb(r, g, b)
            pnlSoftName.Width = lblDBName.Left + lblDBName.Width + picLogo.Left

            ' Whatever ExecuteScalar returns is converted implicitly to the label text.
            lblDB.Text = Program.Command.ExecuteScalar
            ' The auto-sized width is captured and then frozen so that only the height changes
            ' when extra lines are allowed for below.
            w = lblDB.Width
            lblDB.AutoSize = False
            lblDB.Width = w


            Dim l As String = System.Text.Encoding.Unicode.GetString(New Byte() {&HA, 0})

            ' Each occurrence of separator l adds two thirds of a single-line height, e.g. height
            ' 12 and two separators gives 12 + 8 * 2 = 28.
            lblDB.Height = lblDB.Height + (lblDB.Height * (2 / 3)) * (lblDB.Text.Split(l.ToCharArray).Length - 1)

            ' pnlAbout is stacked 8 pixels under the resized lblDB, and the client area ends at
            ' the panel's bottom, 32 pixels wider than the frozen label.
            pnlAbout.Top = lblDB.Top + lblDB.Height + 8
            Me.Height = pnlAbout.Top + pnlAbout.Height
            Dim sz As System.Drawing.Size
            sz.Height = pnlAbout.Top + pnlAbout.Height
            sz.Width = w + 32
            Me.ClientSize = sz


            cmdRegist.Text = System.Text.Encoding.Unicode.GetString(New Byte() {&HE9, &H30, &HA4, &H30, &HBB, &H30, _
                &HF3, &H30, &HB9, &H30, &H7B, &H76, &H32, &H93, &H28, 0, &H26, 0, &H52, 0, &H29, 0})

            ' CheckLicense sets Program.LicenseTo on success, so the name is appended only in that
            ' branch.
            If Program.CheckLicense() Then
                cmdRegist.Visible = False
                lblLicenseTo.Text = System.Text.Encoding.Unicode.GetString(coEng_Ver) + Program.LicenseTo
            Else
                lblLicenseTo.Text = System.Text.Encoding.Unicode.GetString(coEng_Ver)
                cmdRegist.Visible = True
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the registration button; after the dialog closes with OK, it appends whatever
    ''' Program.LicenseTo then holds.
    ''' </summary>
    Private Sub cmdRegist_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dlgRegist As New AboutForm
        If dlgRegist.ShowDialog() = DialogResult.OK Then
            cmdRegist.Visible = False
            lblLicenseTo.Text = lblLicenseTo.Text & " " & Program.LicenseTo
        End If
    End Sub

End Class
End Namespace
