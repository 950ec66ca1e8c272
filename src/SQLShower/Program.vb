Imports Npgsql

Namespace SQLShower
''' <summary>
''' Shared state and helpers used by the forms: the single database connection and command, product
''' text, license check and help lookup.
''' </summary>
Friend Class Program

    '各DBMS共有のメンバ

#Region " declaration "

    Friend Shared NullText As String

    ''' <summary>
    ''' One connection is shared by every form, and Main closes it after the main form returns.
    ''' </summary>
    Friend Shared Connection As New NpgsqlConnection

    Friend Shared Command As NpgsqlCommand

    'DBMSの名前
    Friend Shared DatabaseType As String = "PostgreSQL"

    Friend Shared ShortTag As String = "pg"

    Private Shared strNowTableName As String = ""

    Private Const strKey As String = ""

    Friend Shared ServerVersion As String

    ''' <summary>
    ''' Shared initializers run in textual order, so this reads the values declared above and
    ''' becomes " for PostgreSQL" while strNowTableName is empty.
    ''' </summary>
    Friend Shared ProductDescription As String = strNowTableName & " for " & DatabaseType

    Friend Shared LicenseTo As String

    Friend Shared EncodedCopyright As String = "67,0,111,0,112,0,121,0,114,0,105,0,103,0,104,0,116,0,32,0,40,0,99,0,41,0,32,0,50,0,48,0,48,0,53,0,32,0,69,0,120,0,97,0,109,0,112,0,108,0,101,0"

    Friend Shared CipherKey() As Byte = {124, 68, 19, 8, 125, 115, 5, 125, 0, 22, 83, 3, 63, 115, 46, 58}
    ''' <summary>
    ''' Machine name pieces make the IV differ per computer, e.g. machine "PC01" gives "Po" &amp;
    ''' "P" &amp; "1" &amp; "st" &amp; "PostgreSQL" &amp; "PC01" as UTF-16 bytes; it needs a
    ''' non-empty machine name and DatabaseType of at least four characters.
    ''' </summary>
    Friend Shared CipherIv() As Byte = System.Text.Encoding.Unicode.GetBytes(DatabaseType.Substring(0, 2) & _
        System.Environment.MachineName.Substring(0, 1) & _
        System.Environment.MachineName.Substring(System.Environment.MachineName.Length - 1, 1) & _
        DatabaseType.Substring(2, 2) & DatabaseType & System.Environment.MachineName)

    Private Shared secretstring() As Byte = {120, 91, 24, 32, 14, 28, 83, 4, 103, 111, 99, 110, 15, 39, 113, 93}
    Friend Shared LicenseSalt As String = System.Text.Encoding.Unicode.GetString(secretstring)

    Friend Shared BaseDirectory As String = System.AppDomain.CurrentDomain.BaseDirectory
    Friend Shared ConnectionTimeout As Integer = 10


#End Region

#Region " function "

    <STAThread()> _
    Friend Shared Sub Main()
        ' NullText is set before any form opens, and the main form runs only when the login dialog
        ' returns OK.
        Dim frmLogin As New LoginForm


        NullText = "(Null)"
        If frmLogin.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim frmMain As New MainForm
            frmMain.ShowDialog()

            Connection.Close()
        End If

    End Sub


    ''' <summary>
    ''' The license file passes through a CryptoStream built from CipherKey and CipherIv and yields
    ''' two UTF-16 lines, a name and a hash; the name plus LicenseSalt plus DatabaseType is
    ''' MD5-hashed and compared, and only a match sets LicenseTo.
    ''' </summary>
    Friend Shared Function CheckLicense() As Boolean
        Dim K As System.Security.Cryptography.CryptoStream
        Dim crytDES As System.Security.Cryptography.TripleDESCryptoServiceProvider
        Dim md5 As System.Security.Cryptography.HashAlgorithm

        Dim Secretkey As String
        Dim i As Integer

        Try
            '文字列をMD5と鍵でハッシュ化

            Dim fileName As String

            fileName = LicenseFile()

            Dim fsIn As New System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)

            crytDES = New System.Security.Cryptography.TripleDESCryptoServiceProvider()

            Dim sr As System.IO.StreamReader

            K = New System.Security.Cryptography.CryptoStream(fsIn, crytDES.CreateEncryptor(CipherKey, CipherIv), System.Security.Cryptography.CryptoStreamMode.Read)
            sr = New System.IO.StreamReader(K, System.Text.Encoding.Unicode)

            Dim Str As String = sr.ReadLine
            Dim Hashsrt As String = sr.ReadLine
            ' Nested Try blocks let K and fsIn still be closed when closing the reader throws.
            Try
                sr.Close()
            Catch ex As Exception
            Finally
                K.Close()
                Try
                    fsIn.Close()
                Catch ex As Exception
                End Try

            End Try

            'ソルトとして使用するシークレットキーを指定

            Secretkey = Str & LicenseSalt & DatabaseType


            'md5オブジェクトを作成
            md5 = New System.Security.Cryptography.MD5CryptoServiceProvider()
            'ハッシュ化したいテキストをバイナリ配列に読み込む

            Dim buf() As Byte
            buf = md5.ComputeHash(System.Text.Encoding.Unicode.GetBytes(Secretkey))

            Secretkey = ""

            For i = 0 To buf.Length - 1
                ' Bytes are written without zero padding, e.g. 10 gives "A" and 255 gives "FF", so
                ' the stored hash must use the same form.
                Secretkey = Secretkey & System.Convert.ToString(buf(i), 16).ToUpper
            Next

            If Hashsrt = Secretkey Then
                LicenseTo = Str

                CheckLicense = True
            Else
                CheckLicense = False

            End If

        Catch fdx As System.IO.FileNotFoundException
            ' A missing file counts as unlicensed and shows no message; any other error is shown
            ' and also returns False.
            CheckLicense = False
        Catch ex As Exception

            MessageBox.Show(ex.ToString(), "エラー")
            CheckLicense = False
        End Try


    End Function


    Friend Shared Function LicenseFile() As String
        ' The name is appended directly to BaseDirectory, followed by ShortTag.
        Return BaseDirectory & System.Text.Encoding.Unicode.GetString(New Byte() {&H2E, 0, &H73, 0, &H71, 0, &H6C, 0, &H73, 0, &H68, 0, &H6F, 0, &H77, 0, &H65, 0, &H72, 0}) & ShortTag
    End Function


    Friend Shared Function GetServerVersion() As String
        'サーバーのバージョン(major.minor)
        Dim ver() As String = ServerVersion.Split("."c)
        ' ServerVersion must be set and contain at least one dot, e.g. "8.1.4" returns "8.1".
        Return ver(0) & "." & ver(1)
    End Function


    Public Shared Sub LogException(ByVal Err As Exception, Optional ByVal Source As String = "")
        If Source.Length > 0 Then
            Source = "<<extension>>" & Environment.NewLine & Source & Environment.NewLine
        End If
        ' Full details go to the console with a timestamp, and the extension block appears only
        ' when Source is non-empty; the user sees just the message.
        Console.WriteLine(DateTime.Now.ToString() & System.Environment.NewLine & _
                    "<ToString>" & System.Environment.NewLine & Err.ToString() & System.Environment.NewLine & _
                    "<Message>" & Err.Message & System.Environment.NewLine & _
                    "<Source>" & Err.Source & System.Environment.NewLine & _
                    Source)
        MessageBox.Show(Err.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop)

    End Sub

    Friend Shared Sub ShowHelp(ByVal form As Form, Optional ByVal strTopicName As String = "")
        '=============================================
        '機能           :helpの表示を行う。
        '=============================================
        If strTopicName.Length = 0 Then
            ' An empty topic gives "welcome-ss4pg.html", and "query" gives "query-ss4pg.html".
            strTopicName = "welcome-ss4" & ShortTag & ".html"
        Else
            strTopicName &= "-ss4" & ShortTag & ".html"
        End If


        ' The help file name is relative, so it is resolved from the current directory rather than
        ' BaseDirectory.
        Help.ShowHelp(form, "ss4" & ShortTag & ".chm", strTopicName)
    End Sub

#End Region

End Class
End Namespace
