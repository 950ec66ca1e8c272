' Runs the login dialog of a PostgreSQL client and manages its saved connection aliases. The
' constructor fills the protocol list, loads alias names from svconfig.xml and sizes the form to
' its panels. The Login click builds an Npgsql connection string from the input fields and opens
' it, storing the connection, a command and the server version in Program; it sets DialogResult to
' OK only on success. Aliases are stored as alias elements under aliases in svconfig.xml.
' writeConfig names each saved element after a control's Tag, readAlias maps those names back to
' fields, and toXPathLiteral quotes alias names for the XPath lookups that read, save and delete.
Option Explicit On

Imports Npgsql
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Net.Sockets
Imports System.ComponentModel

Namespace SQLShower
    ''' ===========================================================================
    ''' <summary>LoginフォームクラスForm</summary>
    ''' ===========================================================================
    Public Class LoginForm

        ''' <summary>バッファサイズ</summary>
        Private Const BUFSIZE As Integer = 512
        ''' <summary>コンフィグファイル名</summary>
        Private Const CONFIGFILE As String = "svconfig.xml"
        ''' <summary>PostgreSQL Protocols</summary>
        Private Protocols As ArrayList = New ArrayList

        ''' <summary>
        ''' Failure flag of the current Login attempt. Every failure path in cmdLogin_Click sets it
        ''' True, and its Finally block reads it to choose the DialogResult and then resets it to
        ''' False.
        ''' </summary>
        Private stOpenError As Boolean

        ''' <summary>コンストラクタ</summary>
        Public Sub New()
            MyBase.New()

            InitializeComponent()

            ' Running sums of child control heights for pnlBase (i) and pnlDetail (j), used by the
            ' resize below.
            Dim i As Integer = 0
            Dim j As Integer = 0

            ' アイコンの設定
            Dim asm As Reflection.Assembly = Me.GetType.Assembly
            ' The icon comes from the resource set "SQLShower.Common" in this assembly, under the
            ' key "Icon.PostgreSQL".
            Dim rm As New Resources.ResourceManager("SQLShower.Common", asm)
            Me.Icon = CType(rm.GetObject("Icon.PostgreSQL"), Icon)

            ' Initialize PostgreSQL Versions
            Protocols.Add(New PgProtocol(3, "7.4～"))
            Protocols.Add(New PgProtocol(2, "～7.3"))
            Me.cboProtocol.DataSource = Protocols
            Me.cboProtocol.DisplayMember = "VersionString"
            Me.cboProtocol.ValueMember = "ProtocolVersion"
            ' The default selection is protocol 2, the "～7.3" entry. cleanInput resets to this
            ' same value.
            Me.cboProtocol.SelectedValue = 2

            Text = ProductName & Program.ProductDescription & " - Login"

            ' コンフィグファイルからエイリアス読み込み
            readConfig()
            ' inzProtocol sets pnlMssqlAuth and pnlOracle to height 0 before the sums below are
            ' taken, so if those panels sit in pnlBase or pnlDetail they add nothing.
            inzProtocol()

            ' リサイズ
            Dim newSize As System.Drawing.Size
            Dim ctl As System.Windows.Forms.Control
            ' Each panel's height becomes the sum of its children's heights, as if they were
            ' stacked with no gaps. For example, children of 20, 24 and 20 give 64.
            For Each ctl In pnlBase.Controls
                i = i + ctl.Height
            Next
            pnlBase.Height = i
            For Each ctl In pnlDetail.Controls
                j = j + ctl.Height
            Next
            pnlDetail.Height = j
            ' pnlInput fits the taller of the two panels, measured from pnlBase's top.
            pnlInput.Height = (pnlBase.Top + (Math.Max(i, j)))
            ' The client height ends at the bottom of pnlButtons; the width is kept.
            newSize.Height = (pnlButtons.Top + pnlButtons.Height)

            newSize.Width = ClientSize.Width
            ClientSize = newSize
        End Sub

        ''' --------------------------------------------------
        ''' <summary>フォームクロージング時の処理</summary>
        ''' <param name="sender">フォーム</param>
        ''' <param name="ce">キャンセルイベント引数</param>
        ''' <remarks></remarks>
        ''' --------------------------------------------------
        Private Sub frmLogin_Closing(ByVal sender As Object, ByVal ce As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

            ' A Login click closes the form with OK only when it logged in. A failed attempt sets
            ' stOpenError, which the click clears again when it ends, so the next close, such as
            ' Cancel, goes through.
            ce.Cancel = stOpenError
            stOpenError = False
        End Sub

        ''' ============================================================================
        ''' <summary>ログイン実行処理</summary>
        ''' <param name="sender">イメージャー</param>
        ''' <param name="e">イベント引数</param>
        ''' <remarks></remarks>
        ''' ============================================================================
        Private Sub cmdLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' strConnect collects "Key=value;" pairs. strErrors collects ",name" for each missing
            ' required field, and the leading comma is dropped at display. With both user and host
            ' empty, the message reads "ユーザー,ホスト名を入力してください。".
            Dim strConnect As String = ""
            Dim strErrors As String = ""
            Dim strUser As String
            Dim strPassword As String
            Dim strHostName As String
            Dim strPort As String
            Dim strDB As String

            Try
                Me.Cursor = Cursors.WaitCursor

                ' 接続文字列の作成
                '----------------------------------------------------------------------
                If (Me.pnlUser.Enabled) Then
                    ' ユーザー
                    strUser = Me.txtUser.Text.Trim
                    If strUser.Length > 0 Then
                        strConnect = strConnect & "Username=" & strUser & ";"
                    Else
                        strErrors = strErrors & ",ユーザー"
                    End If
                    ' パスワード
                    strPassword = Me.txtPassword.Text.Trim
                    ' A blank password adds no Password key. An IOException during the open is
                    ' then reported by the catch below as a missing password.
                    If strPassword.Length > 0 Then
                        strConnect = strConnect & "Password=" & strPassword & ";"
                    End If
                End If
                ' ホスト名
                strHostName = Me.txtHostName.Text.Trim
                ' ポート
                strPort = Me.txtPort.Text.Trim
                ' データベース
                strDB = Me.txtDB.Text.Trim
                ' The host is required. Port and database are optional, and when left out Npgsql's
                ' own defaults apply.
                If strHostName.Length > 0 Then
                    strConnect = strConnect & "Server=" & strHostName & ";"
                Else
                    strErrors = strErrors & ",ホスト名"
                End If
                If strPort.Length > 0 Then
                    strConnect = strConnect & "Port=" & strPort & ";"
                End If
                If strDB.Length > 0 Then
                    strConnect = strConnect & "Database=" & strDB & ";"
                End If
                ' The server is read as it sends after set client_encoding=SJIS below.
                strConnect = strConnect & "Encoding=shift_jis;"
                If Me.chkSSL.Checked Then
                    ' SSL is required, and Trust Server Certificate=true makes Npgsql accept the
                    ' server's certificate without checking it.
                    strConnect = strConnect & "SSL Mode=Require;Trust Server Certificate=true;"
                End If

                ' エラーチェック
                '----------------------------------------------------------------------
                If strErrors.Length = 0 Then
                    ' 接続実行
                    '----------------------------------------------------------------------
                    Program.Connection = New NpgsqlConnection(strConnect)
                    ' Program.Connection is assigned before Open. If Open fails, it still holds
                    ' the connection object that did not open.
                    Program.Connection.Open()

                    ' サーバーコマンド生成
                    Program.Command = New NpgsqlCommand()
                    ' バージョン情報更新
                    Program.ServerVersion = Program.Connection.ServerVersion.ToString

                    Program.Command.Connection = Program.Connection

                    ' Reaching this point counts as a successful login, even if the encoding
                    ' command below fails.
                    stOpenError = False
                    ' クライアントの漢字コードを設定する。
                    Program.Command.CommandText = "set client_encoding=SJIS;"

                    Try
                        ' If setting the encoding fails, the error is swallowed and the login
                        ' still succeeds.
                        Program.Command.ExecuteNonQuery()
                    Catch ex As NpgsqlException
                        ' パーミッション無き場合など。
                        ' そのまま無視
                    End Try
                Else
                    ' 入力チェック
                    '----------------------------------------------------------------------
                    MessageBox.Show(strErrors.Substring(1) & "を入力してください。", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' A validation failure keeps the dialog open, and no connection is attempted.
                    stOpenError = True
                End If
            Catch ex As System.IO.IOException
                MessageBox.Show("パスワードを入力してください。", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                stOpenError = True
            Catch ex As NpgsqlException
                Dim iex As Exception = ex.InnerException
                ' With no inner exception, the error came from the server. A PostgresException
                ' adds its SqlState, so a SqlState of 28P01 shows "PGSQL-28P01 : " followed by
                ' MessageText. Any other NpgsqlException shows only its Message.
                If iex Is Nothing Then
                    Dim strCode As String = ""
                    Dim strMessage As String = ex.Message
                    Dim pgex As PostgresException = TryCast(ex, PostgresException)
                    If pgex IsNot Nothing Then
                        strCode = "-" & pgex.SqlState
                        strMessage = pgex.MessageText
                    End If
                    MessageBox.Show("PGSQL" & strCode & " : " & strMessage, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    ' A socket failure is recognised by rebuilding the text that
                    ' SocketException.ToString would give and comparing it exactly. When the text
                    ' differs, the port-format prefix check and then the generic message are used
                    ' instead.
                    Dim sse As String = "System.Net.Sockets.SocketException: " & iex.Message & System.Environment.NewLine & iex.StackTrace
                    If iex.ToString = sse Then
                        Dim se As SocketException = CType(iex, SocketException)
                        ' ErrorCode is compared with SocketError values. A timeout, a refused
                        ' connection or an unknown host shows a short message, such as "NET-10061
                        ' : " and the message for a refused connection. Any other code shows the
                        ' full exception text with an error icon.
                        Select Case se.ErrorCode
                            Case SocketError.TimedOut, SocketError.ConnectionRefused, SocketError.HostNotFound
                                MessageBox.Show("NET-" & se.ErrorCode & " : " & se.Message, "Network Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Case Else
                                MessageBox.Show("NET-" & se.ErrorCode & " : " & se.ToString, "Network Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Select
                    ElseIf iex.Message.StartsWith("expecting PORT=[Numeric] value in ConnectionString") Then
                        MessageBox.Show("[ポート]には数字を入力してください。", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show(iex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
                ' Every NpgsqlException path counts as a failure.
                stOpenError = True
            Catch ex As SocketException
                ' A SocketException thrown directly, rather than wrapped, gets the same
                ' code-to-message mapping as above.
                Select Case ex.ErrorCode
                    Case SocketError.TimedOut, SocketError.ConnectionRefused, SocketError.HostNotFound
                        MessageBox.Show("NET-" & ex.ErrorCode & " : " & ex.Message, "Network Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Case Else
                        MessageBox.Show("NET-" & ex.ErrorCode & " : " & ex.ToString, "Network Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Select
                stOpenError = True
            Catch ex As ArgumentException When TypeOf ex.InnerException Is FormatException
                ' A non-numeric port is refused by the NpgsqlConnection constructor.
                MessageBox.Show("[ポート]には数字を入力してください。", "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                stOpenError = True
            Catch ex As Exception
                ' Any other exception is shown in full, and the attempt counts as failed. An
                ' ArgumentException without a FormatException inside, which the When filter above
                ' rejects, also ends up here.
                MessageBox.Show(ex.ToString)
                stOpenError = True
            Finally
                Me.Cursor = Cursors.Default
                ' DialogResult becomes OK only when no failure path set the flag. For a form shown
                ' with ShowDialog, setting it closes the form after this handler returns.
                If Not stOpenError Then
                    Me.DialogResult = DialogResult.OK
                End If
                stOpenError = False
            End Try
        End Sub

        Private Sub cmdDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' The button text tracks the state: "<" means the detail panel is open. Collapsing
            ' shrinks the width to pnlDetail's left edge plus the button width, and expanding
            ' restores a fixed width of 512.
            If Me.cmdDetail.Text = "<" Then
                Me.Width = Me.pnlDetail.Location.X + Me.cmdDetail.Size.Width
                Me.pnlDetail.Visible = False
                Me.cmdDetail.Text = ">"
                Me.cboAlias.Focus()
            Else
                Me.pnlDetail.Visible = True
                Me.Width = 512
                Me.cmdDetail.Text = "<"
                Me.txtHostName.Focus()
            End If
        End Sub

        ''' ============================================================================
        ''' <summary>コンフィグ読み込み処理</summary>
        ''' <remarks></remarks>
        ''' ============================================================================
        Private Sub readConfig()
            ' Adds the name attribute of each /aliases/alias element to cboAlias, in document
            ' order. GetAttribute returns an empty string for an alias with no name.
            Dim xPathDoc As XPath.XPathDocument
            Dim xPathNav As XPath.XPathNavigator
            Dim xpNodeIter As XPath.XPathNodeIterator

            Try
                'エイリアスの追加
                xPathDoc = New XPath.XPathDocument(CONFIGFILE)
                xPathNav = xPathDoc.CreateNavigator()

                xpNodeIter = xPathNav.Select("/aliases/alias")

                While xpNodeIter.MoveNext()
                    cboAlias.Items.Add(xpNodeIter.Current.GetAttribute("name", ""))
                End While

            Catch ex As System.IO.FileNotFoundException
                ' 初回起動時は出ないほうが、優しいか？
                If Not ex.FileName.EndsWith("\" & CONFIGFILE) Then
                    MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            Finally
                xpNodeIter = Nothing
                xPathNav = Nothing
                xPathDoc = Nothing
            End Try
        End Sub

        ''' ============================================================================
        ''' <summary>XPath式で使う文字列リテラルを作成</summary>
        ''' <param name="value">値</param>
        ''' <returns>XPath文字列リテラル</returns>
        ''' ============================================================================
        Private Function toXPathLiteral(ByVal value As String) As String
            ' Picks a quoting form that the value cannot break. "abc" gives 'abc', and "it's"
            ' gives "it's". A value with both kinds of quote, such as a'b"c, is split around each
            ' apostrophe into concat('a', "'", 'b"c').
            If value.IndexOf("'") < 0 Then
                Return "'" & value & "'"
            End If
            If value.IndexOf("""") < 0 Then
                Return """" & value & """"
            End If
            Return "concat('" & value.Replace("'", "', ""'"", '") & "')"
        End Function

        ''' ============================================================================
        ''' <summary>選択したエイリアスに該当する詳細情報の取得と表示を行う処理</summary>
        ''' <returns>存在チェック</returns>
        ''' <remarks></remarks>
        ''' ============================================================================
        Private Function readAlias() As Boolean
            ' The file is loaded and queried before the Try, so a missing or malformed
            ' svconfig.xml throws to the caller instead of being shown here.
            Dim xPathDoc As XPath.XPathDocument = New XPath.XPathDocument(CONFIGFILE)
            Dim xPathNav As XPath.XPathNavigator = xPathDoc.CreateNavigator()
            Dim xpIter As XPath.XPathNodeIterator = xPathNav.Select("/aliases/alias[@name=" & toXPathLiteral(Me.cboAlias.Text) & "]")
            Try
                '選択されているエイリアスに属するデータの取得
                cleanInput(Me.pnlInput)

                ' Only the first alias with a matching name is read; duplicates after it are
                ' ignored.
                xpIter.MoveNext()
                ' Moves onto the alias's first child element. The loop then walks its siblings and
                ' fills the field whose case matches each element name.
                xpIter.Current.MoveToFirstChild()

                Do
                    Select Case xpIter.Current.Name
                        Case "user"
                            Me.txtUser.Text = xpIter.Current.Value
                        Case "password"
                            Me.txtPassword.Text = xpIter.Current.Value
                        Case "hostname"
                            Me.txtHostName.Text = xpIter.Current.Value
                        Case "port"
                            Me.txtPort.Text = xpIter.Current.Value
                        Case "database"
                            Me.txtDB.Text = xpIter.Current.Value
                        Case "ssl"
                            ' An ssl value of "True" takes effect only while pnlSSL is enabled,
                            ' which depends on the license check in inzProtocol.
                            If xpIter.Current.Value = "True" And Me.pnlSSL.Enabled Then
                                Me.chkSSL.Checked = True
                            End If
                        Case "protocol"
                            ' The text is converted to Int32 to match ProtocolVersion, the
                            ' ValueMember. A non-numeric value throws, and the catch shows it
                            ' after the earlier fields have already been filled.
                            Me.cboProtocol.SelectedValue = System.Convert.ToInt32(xpIter.Current.Value)
                    End Select
                Loop While xpIter.Current.MoveToNext()

            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            Finally
                xpIter = Nothing
                xPathNav = Nothing
                xPathDoc = Nothing
            End Try
        End Function

        Private Sub cboAlias_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            readAlias()
        End Sub

        Private Sub cboAlias_Leave(ByVal sender As Object, ByVal e As EventArgs)
            ' Typing an existing name and leaving the box selects that item. A name with no exact
            ' match sets SelectedIndex to -1, which cmdSave_Click and cmdDelete_Click treat as an
            ' unsaved alias.
            SelectMatchingAlias(cboAlias)
        End Sub

        Private Sub cboAlias_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
            AutoCompleteAlias(cboAlias, e)
        End Sub

        ''' ============================================================================
        ''' <summary>エイリアス保存処理</summary>
        ''' <param name="sender">イメージャー</param>
        ''' <param name="e">イベント引数</param>
        ''' <remarks></remarks>
        ''' ============================================================================
        Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim childElement As XmlElement
            Dim xmlDoc As XmlDocument = New XmlDocument
            Dim aliasElement As XmlElement
            Dim rootElement As XmlElement

            Try
                ' An alias name is required, since it becomes the name attribute.
                If Me.cboAlias.Text.Length = 0 Then
                    MessageBox.Show("エイリアスを入力してください。", _
                                "保存", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                Try
                    xmlDoc.Load(CONFIGFILE)
                Catch ex As System.IO.FileNotFoundException
                    ' With no file yet, saving starts from an empty aliases root.
                    xmlDoc.LoadXml("<?xml version=""1.0""?><aliases></aliases>")
                End Try

                rootElement = xmlDoc.DocumentElement()

                ' An alias counts as existing only through SelectedIndex. Its old element is
                ' removed and rebuilt, so the saved alias moves to the end of the file. A new name
                ' is added to the list.
                If Me.cboAlias.SelectedIndex >= 0 Then
                    rootElement.RemoveChild(rootElement.SelectSingleNode("alias[@name=" & toXPathLiteral(Me.cboAlias.Text) & "]"))
                Else
                    Me.cboAlias.Items.Add(Me.cboAlias.Text)
                End If

                aliasElement = xmlDoc.CreateElement("alias")
                aliasElement.SetAttribute("name", Me.cboAlias.Text)

                ' childElement is passed ByVal as scratch. writeConfig fills aliasElement from
                ' every enabled, visible control in pnlInput.
                writeConfig(Me.pnlInput, childElement, xmlDoc, aliasElement)
                rootElement.AppendChild(aliasElement)
                xmlDoc.Save(CONFIGFILE)

                MessageBox.Show("エイリアス[ " & Me.cboAlias.Text & " ]を保存しました。", _
                            "保存", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            Finally
                childElement = Nothing
                aliasElement = Nothing
                rootElement = Nothing
                xmlDoc = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Recursively writes one child element per set control into parentElement. The element
        ''' name comes from the control's Tag, so a Tag must match a case in readAlias for the value
        ''' to load back. A panel is skipped with all its contents when it is disabled or hidden, so
        ''' fields in a collapsed pnlDetail or a disabled pnlUser are not saved.
        ''' </summary>
        Private Sub writeConfig(ByVal panel As System.Windows.Forms.Panel, ByVal childNode As XmlElement, ByVal xmlDoc As XmlDocument, ByVal parentElement As XmlElement)
            Dim ctl As Control

            If panel.Enabled And panel.Visible Then
                For Each ctl In panel.Controls
                    Select Case ctl.GetType.Name
                        Case "TextBox"
                            ' Empty text boxes and txtPassword are never written, so a password is
                            ' loaded only from a file that already holds one.
                            If ctl.Text.Length > 0 And Not ctl.Name = "txtPassword" Then
                                childNode = xmlDoc.CreateElement(CType(ctl.Tag, String))
                                childNode.InnerText = ctl.Text
                                parentElement.AppendChild(childNode)
                            End If
                        Case "CheckBox"
                            Dim chk As CheckBox = CType(ctl, CheckBox)
                            If chk.Checked Then
                                childNode = xmlDoc.CreateElement(CType(chk.Tag, String))
                                childNode.InnerText = "True"
                                parentElement.AppendChild(childNode)
                            End If
                        Case "RadioButton"
                            Dim radio As RadioButton = CType(ctl, RadioButton)
                            If radio.Checked Then
                                ' For a radio button, the element is named by the panel's Tag and
                                ' holds the radio's Tag as its value.
                                childNode = xmlDoc.CreateElement(CType(panel.Tag, String))
                                childNode.InnerText = CType(radio.Tag, String)
                                parentElement.AppendChild(childNode)
                            End If
                        Case "ComboBox"
                            ' The alias combo itself is not saved as a field; its text is already
                            ' the name attribute.
                            If ctl.Name = "cboAlias" Then
                                Exit Select
                            End If
                            Dim combo As ComboBox = CType(ctl, ComboBox)
                            childNode = xmlDoc.CreateElement(CType(ctl.Tag, String))
                            ' SelectedValue is written as text, so cboProtocol stores "3" or "2",
                            ' which readAlias converts back to Int32.
                            childNode.InnerText = CType(combo.SelectedValue, String)
                            parentElement.AppendChild(childNode)
                        Case "Panel"
                            writeConfig(CType(ctl, Panel), childNode, xmlDoc, parentElement)
                    End Select
                Next
            End If
        End Sub

        ''' ============================================================================
        ''' <summary>エイリアス削除処理</summary>
        ''' <param name="sender">イメージャー</param>
        ''' <param name="e">EventArgs</param>
        ''' <remarks></remarks>
        ''' ============================================================================
        Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim xmlDoc As XmlDocument = New XmlDocument
            Dim rootElement As XmlElement

            Try
                ' Only a selected alias can be deleted, and only after the user confirms. The XML
                ' element, the list item and the input fields are removed in that order.
                If Me.cboAlias.SelectedIndex >= 0 Then
                    If MessageBox.Show( _
                            "エイリアス[ " & _
                            Me.cboAlias.Text & _
                            " ]を削除します。" & System.Environment.NewLine & _
                            "よろしいですか？", _
                            "エイリアス削除", _
                            MessageBoxButtons.OKCancel, _
                            MessageBoxIcon.Question _
                    ) = DialogResult.OK Then
                        xmlDoc.Load(CONFIGFILE)
                        rootElement = xmlDoc.DocumentElement
                        With rootElement
                            ' If the file has no alias with this name, SelectSingleNode returns
                            ' Nothing and RemoveChild throws. The catch shows the error, and the
                            ' list is left unchanged.
                            .RemoveChild(.SelectSingleNode("alias[@name=" & toXPathLiteral(Me.cboAlias.Text) & "]"))
                        End With
                        xmlDoc.Save(CONFIGFILE)

                        With Me.cboAlias
                            .Items.Remove(.SelectedItem)
                        End With

                        cleanInput(Me.pnlInput)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            Finally
                rootElement = Nothing
                xmlDoc = Nothing
            End Try
        End Sub

        ''' ============================================================================
        ''' <summary>入力領域の値をクリア</summary>
        ''' <param name="panel">入力パネル</param>
        ''' <remarks></remarks>
        ''' ============================================================================
        Private Sub cleanInput(ByVal panel As Panel)
            ' Recursively empties text boxes and clears check boxes in every nested panel, even
            ' disabled or hidden ones. Combo boxes and radio buttons are left as they are.
            Dim ctl As Control
            For Each ctl In panel.Controls
                Select Case ctl.GetType.Name
                    Case "TextBox"
                        ctl.Text = ""
                    Case "CheckBox"
                        Dim chk As CheckBox = CType(ctl, CheckBox)
                        chk.Checked = False
                    Case "Panel"
                        cleanInput(CType(ctl, Panel))
                End Select
            Next
            ' The protocol is reset only on the outermost call for pnlInput, not once for each
            ' nested panel.
            If panel.Name = "pnlInput" Then
                cboProtocol.SelectedValue = 2
            End If
        End Sub

        Public Sub AutoCompleteAlias(ByVal target As System.Windows.Forms.ComboBox, ByVal e As System.Windows.Forms.KeyEventArgs)
            Dim selstr As String
            Dim found As Integer
            Dim obj As Object
            Dim data As String
            Dim rest As String

            ' Backspace matches a case with an empty body, so it does nothing and text the user
            ' just deleted is not completed again. Arrow keys and Delete return at once.
            Select Case e.KeyCode
                Case Keys.Back
                Case Keys.Left
                    Return
                Case Keys.Right
                    Return
                Case Keys.Up
                    Return
                Case Keys.Delete
                    Return
                Case Keys.Down
                    Return
                Case Else
                    selstr = target.Text
                    ' FindString matches a prefix without regard to case. With an item
                    ' "Production" and typed text "pro", rest is "duction". The text becomes
                    ' "production", keeping the user's typed case, and "duction" is left selected
                    ' so the next keystroke replaces it.
                    found = target.FindString(selstr)
                    If found >= 0 Then
                        obj = target.Items(found)
                        data = target.GetItemText(obj)
                        rest = data.Substring(selstr.Length)
                        target.Text = selstr + rest
                        target.SelectionStart = selstr.Length
                        target.SelectionLength = rest.Length
                    End If
            End Select
        End Sub

        Public Sub SelectMatchingAlias(ByVal target As System.Windows.Forms.ComboBox)
            Dim iFound As Integer
            ' FindStringExact returns -1 when nothing matches, and assigning -1 clears the
            ' selection.
            iFound = target.FindStringExact(target.Text)
            target.SelectedIndex = iFound
        End Sub

        Private Sub chkMssqlAuthWin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Checked is read through late binding on the Object sender. While it is on, the user
            ' and password panels are disabled, so cmdLogin_Click omits them and writeConfig skips
            ' them.
            If sender.Checked = True Then
                Me.pnlUser.Enabled = False
                Me.pnlPassword.Enabled = False
            Else
                Me.pnlUser.Enabled = True
                Me.pnlPassword.Enabled = True
            End If
        End Sub

        Private Sub inzProtocol()
            ' The MSSQL and Oracle panels are collapsed to zero height, and only the SSL option is
            ' shown.
            Me.pnlMssqlAuth.Height = 0
            Me.pnlOracle.Height = 0
            Me.pnlSSL.Visible = True

            ' Without a license, SSL stays disabled, which also stops readAlias from setting it
            ' and writeConfig from saving it, and the Save and Delete buttons are turned off.
            If Program.CheckLicense() Then
                cmdSave.Enabled = True
                cmdDelete.Enabled = True
            Else
                pnlSSL.Enabled = False
                cmdSave.Enabled = False
                cmdDelete.Enabled = False
            End If
        End Sub

#Region " ヘルプファイル呼出 "
        Private Sub Login_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
            ' Opens the help topic "login" through Program.ShowHelp, with this form as the owner.
            Program.ShowHelp(Me, "login")
        End Sub
#End Region

    End Class
End Namespace
