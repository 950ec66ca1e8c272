' Registration dialog: the typed name and code are written to the license file and then checked
' with Program.CheckLicense, and only a passing check closes the dialog with OK. The window title
' and both labels are set at run time from UTF-16 byte arrays. The Closing handler can cancel one
' close through ExitFlg.
Namespace SQLShower
    Partial Public Class AboutForm

        Public Sub New()
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            Dim bytCode, bytName, bytTitle As Byte()
            bytTitle = New Byte() {233, 48, 164, 48, 187, 48, 243, 48, 185, 48, 123, 118, 50, 147}
            Me.Text = System.Text.Encoding.Unicode.GetString(bytTitle)
            bytName = New Byte() {123, 118, 50, 147, 5, 128, 13, 84}
            Me.lblName.Text = System.Text.Encoding.Unicode.GetString(bytName)
            bytCode = New Byte() {233, 48, 164, 48, 187, 48, 243, 48, 185, 48, 179, 48, 252, 48, 201, 48}
            Me.lblCode.Text = System.Text.Encoding.Unicode.GetString(bytCode)

            AddHandler Me.cmdOK.Click, AddressOf cmdOK_Click
        End Sub

        Private ExitFlg As Boolean

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim K As System.Security.Cryptography.CryptoStream
            Dim crytDES As New System.Security.Cryptography.TripleDESCryptoServiceProvider()
            Dim buf() As Byte

            Try
                ' CheckLicense reads the file through an encryptor, so the name and the code are
                ' stored decrypted, in whole blocks, and read back as its first two lines.
                buf = System.Text.Encoding.Unicode.GetBytes(txtName.Text & vbCrLf & txtCode.Text & vbCrLf)
                ' Padding mode None needs whole 8-byte blocks, so zero bytes are added: name "a"
                ' and code "b" give 6 UTF-16 characters, 12 bytes, rounded up to 16.
                ReDim Preserve buf(((buf.Length + 7) \ 8) * 8 - 1)
                crytDES.Padding = System.Security.Cryptography.PaddingMode.None
                ' FileMode.Create replaces any existing license file, and closing the CryptoStream
                ' writes the last block and closes the file stream.
                K = New System.Security.Cryptography.CryptoStream(New System.IO.FileStream(Program.LicenseFile(), System.IO.FileMode.Create), _
                    crytDES.CreateDecryptor(Program.CipherKey, Program.CipherIv), System.Security.Cryptography.CryptoStreamMode.Write)
                K.Write(buf, 0, buf.Length)
                K.Close()
            Catch ex As Exception
                ' A failed write is only reported; the check below still runs on whatever license
                ' file exists.
                MessageBox.Show(ex.ToString(), "エラー")
            End Try

            ' Only a name and code that CheckLicense accepts close the dialog with OK.
            If Program.CheckLicense() Then
                Me.DialogResult = DialogResult.OK
            Else
                MessageBox.Show("名前またはコードが正しくありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub

        Private Sub Me_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            ' A set ExitFlg cancels this one close and is then cleared, so the next close goes
            ' through.
            e.Cancel = ExitFlg
            ExitFlg = False
        End Sub

    End Class
End Namespace
