Imports System.IO

Namespace SQLShower.Tests

    ''' <summary>
    ''' Each test starts either Program.Main or a LoginForm under a Driver. The Driver's queued
    ''' steps act on the newest visible form, and any message box text is collected in Boxes.
    ''' </summary>
    Public Class LoginTests

        ''' <summary>
        ''' Every call creates a fresh random temp directory and makes it the current directory. The
        ''' tests rely on the program picking up svconfig.xml from there, so one test's aliases
        ''' never leak into another.
        ''' </summary>
        Private Shared Sub UseConfig(xml As String)
            Dim dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
            File.WriteAllText(Path.Combine(dir, "svconfig.xml"), xml)
            Environment.CurrentDirectory = dir
        End Sub

        <Fact>
        Public Sub StartShowsTheLoginDialogWithItsAliases()
            Dim icon As Icon = Nothing
            Dim aliases As String() = Nothing
            UseConfig("<aliases><alias name=""dev""/><alias name=""prod""/></aliases>")
            ' The single step reads the dialog and then cancels it. That lets Program.Main return
            ' without a login or a main window.
            Using d As New Driver(Sub(f)
                                      icon = f.Icon
                                      aliases = Part(Of ComboBox)(f, "cboAlias").Items.Cast(Of String)().ToArray()
                                      Part(Of Button)(f, "cmdCancel").PerformClick()
                                  End Sub)
                Program.Main()
            End Using
            ' Starting up and cancelling must not raise a single message box.
            Assert.Empty(Boxes)
            Assert.NotNull(icon)
            Assert.Equal({"dev", "prod"}, aliases)
        End Sub

        <Fact>
        Public Sub LoginOpensTheMainWindowWithDatabaseAndUser()
            Dim status As String = Nothing
            WithMain(Sub(main) status = Part(Of StatusBarPanel)(main, "sbpUserName").Text)
            Assert.Empty(Boxes)
            Assert.Equal("DB:" & Database & " USER:" & UserName, status)
        End Sub

        <Fact>
        Public Sub FailedLoginsSayWhyAndKeepTheDialogOpen()
            Dim result As DialogResult
            ' Steps run one per tick on the newest visible form. Each failed attempt must
            ' therefore leave the login dialog open for the next step, and the final step cancels
            ' it.
            Using d As New Driver(Sub(f) LogIn(f, "", Password, "", Port),
                                  Sub(f) LogIn(f, UserName, "wrong", "localhost", Port),
                                  Sub(f) LogIn(f, UserName, Password, "localhost", "1"),
                                  Sub(f) LogIn(f, UserName, Password, "localhost", "abc"),
                                  Sub(f) Part(Of Button)(f, "cmdCancel").PerformClick())
                ' Showing LoginForm directly, instead of calling Program.Main, tests the dialog on
                ' its own, and its result is the one returned by cancelling.
                result = New LoginForm().ShowDialog()
            End Using
            Assert.Equal(DialogResult.Cancel, result)
            ' There is one box per failed attempt, in step order: empty user and host, wrong
            ' password, port 1 refused, and a port that is not a number.
            Assert.Equal(4, Boxes.Count)
            Assert.Equal("ユーザー,ホスト名を入力してください。", Boxes(0))
            ' A server error is shown as PGSQL-, then the SQLSTATE code, then " : " and the
            ' server's message.
            Assert.Equal("PGSQL-28P01 : password authentication failed for user """ & UserName & """", Boxes(1))
            Assert.Contains("refused", Boxes(2))
            Assert.Equal("[ポート]には数字を入力してください。", Boxes(3))
        End Sub

        <Fact>
        Public Sub AliasesFillTheFields()
            ' The first alias sets every field including a protocol. The second has a password but
            ' no port or database.
            UseConfig("<aliases><alias name=""dev""><user>u1</user><hostname>h1</hostname><port>5433</port><database>d1</database><protocol>3</protocol></alias>" &
                      "<alias name=""production""><user>u2</user><password>p2</password><hostname>h2</hostname></alias></aliases>")
            Using f As New LoginForm()
                f.Show()
                Dim cbo As ComboBox = Part(Of ComboBox)(f, "cboAlias")
                ' Picking an index fills the text boxes and selects protocol 3 in cboProtocol by
                ' its value.
                cbo.SelectedIndex = 0
                Assert.Equal({"u1", "h1", "5433", "d1"}, {"txtUser", "txtHostName", "txtPort", "txtDB"}.Select(Function(n) Part(Of TextBox)(f, n).Text))
                Assert.Equal(3, Part(Of ComboBox)(f, "cboProtocol").SelectedValue)

                ' Typing a prefix and releasing a key completes the text to the alias that starts
                ' with it. Leaving the box then makes that alias the selected one.
                cbo.Text = "pro"
                Raise(cbo, "OnKeyUp", New KeyEventArgs(Keys.O))
                Assert.Equal("production", cbo.Text)
                Raise(cbo, "OnLeave", EventArgs.Empty)
                Assert.Equal(1, cbo.SelectedIndex)
                ' Fields the alias leaves out are cleared rather than kept, so the port 5433 from
                ' the first alias does not survive.
                Assert.Equal({"u2", "p2", "h2", ""}, {"txtUser", "txtPassword", "txtHostName", "txtPort"}.Select(Function(n) Part(Of TextBox)(f, n).Text))

                ' Saving and deleting aliases are licensed features.
                Assert.False(Part(Of Button)(f, "cmdSave").Enabled)
                Assert.False(Part(Of Button)(f, "cmdDelete").Enabled)
            End Using
        End Sub

    End Class

End Namespace
