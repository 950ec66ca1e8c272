Namespace SQLShower.Tests

    ''' <summary>
    ''' Every test logs in through WithMain with the PG* environment values against a live
    ''' PostgreSQL server. Results are read back through each sheet's ResultTable and its grid
    ''' column styles.
    ''' </summary>
    Public Class MainTests

        ''' <summary>
        ''' Messages that span lines are compared with Environment.NewLine between the parts.
        ''' </summary>
        Private Shared ReadOnly NL As String = Environment.NewLine

        ''' <summary>
        ''' Each row becomes its ItemArray, so whole rows compare with a single Assert.Equal.
        ''' </summary>
        Private Shared Function Grid(tab As QueryResultTab) As Object()()
            Return tab.ResultTable.Rows.Cast(Of DataRow)().Select(Function(r) r.ItemArray).ToArray()
        End Function

        ''' <summary>
        ''' The tests assume the sheet installs exactly one table style, whose column styles follow
        ''' the result's column order.
        ''' </summary>
        Private Shared Function Styles(tab As QueryResultTab) As DataGridColumnStyle()
            Return tab.ResultGrid.TableStyles(0).GridColumnStyles.Cast(Of DataGridColumnStyle)().ToArray()
        End Function

        ''' <summary>
        ''' Clicks a toolbar button the way the toolbar itself does, through its protected
        ''' OnButtonClick with that button.
        ''' </summary>
        Private Shared Sub Toolbar(main As MainForm, button As String)
            Raise(Part(Of ToolBar)(main, "tbarMain"), "OnButtonClick", New ToolBarButtonClickEventArgs(Part(Of ToolBarButton)(main, button)))
        End Sub

        <Fact>
        Public Sub RunShowsRowsCountsAndErrorsOnTheSheet()
            WithMain(
                Sub(main)
                    ' A temp table lasts only as long as the session, so the test leaves nothing
                    ' behind in the database.
                    Run(main, "create temp table fruit(id int, name text, price numeric, sold timestamptz, pic bytea, note text)")
                    ' Row 1 fills every column except note. Row 2 has a null timestamp and an
                    ' empty bytea, to cover both null and empty values.
                    Run(main, "insert into fruit values (1, 'りんご', 1.5, '2026-12-15 10:00+00', '\x0aff', null), (2, 'みかん', 2, null, '', 'n')")
                    Part(Of RichTextBox)(main, "rtfSQL").Text = "select * from fruit order by id"
                    Toolbar(main, "tbrExecute")
                    Dim tab As QueryResultTab = Sheet(main)
                    Assert.Equal({"id", "name", "price", "sold", "pic", "note"}, Styles(tab).Select(Function(c) c.HeaderText))
                    ' int, numeric and timestamptz map to Integer, Decimal and DateTime. bytea
                    ' arrives as String text, not as a byte array.
                    Assert.Equal({GetType(Integer), GetType(String), GetType(Decimal), GetType(DateTime), GetType(String), GetType(String)},
                                 tab.ResultTable.Columns.Cast(Of DataColumn)().Select(Function(c) c.DataType))
                    ' The numeric column gets the centred style, while the other columns keep
                    ' their own.
                    Assert.IsType(Of App.Controls.CenteredTextColumn)(Styles(tab)(2))
                    Assert.Equal("yyyy/MM/dd H:mm:sszzz", CType(Styles(tab)(3), DataGridTextBoxColumn).Format)
                    ' Null cells in the note column display the text "(Null)".
                    Assert.Equal("(Null)", Styles(tab)(5).NullText)
                    Dim rows As Object()() = Grid(tab)
                    ' The timestamptz value comes back converted to local time, and the bytea
                    ' comes back as the same hex text that was inserted.
                    Assert.Equal({1, "りんご", 1.5D, New DateTime(2026, 12, 15, 10, 0, 0, DateTimeKind.Utc).ToLocalTime(), "\x0aff", DBNull.Value}, rows(0))
                    ' An empty bytea reads back as the bare prefix \x, not as an empty string.
                    Assert.Equal({2, "みかん", 2D, DBNull.Value, "\x", "n"}, rows(1))
                    Assert.Equal("2行選択しました。", Part(Of StatusBarPanel)(main, "sbpMessage").Text)

                    ' A one-column result replaces the previous grid entirely, so only one column
                    ' remains visible.
                    Run(main, "select 'x' as only")
                    Assert.Equal({New Object() {"x"}}, Grid(Sheet(main)))
                    Assert.Equal(1, Sheet(main).ResultGrid.VisibleColumnCount)
                    ' Blank SQL produces a message instead of being sent to the server.
                    Run(main, " ")
                    Run(main, "update fruit set price = 3")
                    Run(main, "select * from nosuch")
                    ' Calling an unknown function yields a server error that also carries a hint.
                    Run(main, "select lenght('x')")
                    ' A notice raised inside a DO block is shown as a message box containing only
                    ' its text.
                    Run(main, "do $$ begin raise notice 'hello'; end $$")
                    ' Boxes collects every message of this test in order: the create, the insert,
                    ' the blank run, the update, two server errors with the hint on its own line,
                    ' and the notice. The selects add none.
                    Assert.Equal({"処理が完了しました。", "2行更新しました。", "SQL文が入力されていません。", "2行更新しました。",
                                  "PGSQL-42P01 : relation ""nosuch"" does not exist",
                                  "PGSQL-42883 : function lenght(unknown) does not exist" & NL & "No function matches the given name and argument types. You might need to add explicit type casts.",
                                  "hello"}, Boxes)
                End Sub)
        End Sub

        <Fact>
        Public Sub RunOnANewSheetAddsATab()
            WithMain(
                Sub(main)
                    Run(main, "select 1 as a")
                    ' mnuNewexecute opens a new tab named Result1 and selects it, while the first
                    ' sheet keeps its own rows.
                    Run(main, "select 2 as b, 3 as c", "mnuNewexecute")
                    Dim tabs As TabControl = Part(Of TabControl)(main, "tabResult")
                    Assert.Equal(1, tabs.SelectedIndex)
                    Assert.Equal("Result1", Sheet(main).Text)
                    Assert.Equal({New Object() {2, 3}}, Grid(Sheet(main)))
                    Assert.Equal({New Object() {1}}, Grid(Sheet(main, 0)))

                    Part(Of RichTextBox)(main, "rtfSQL").Text = "set search_path to public"
                    Toolbar(main, "tbrNewexecute")
                    ' There are still two tabs: a statement without a result set does not add a
                    ' sheet, even through tbrNewexecute.
                    Assert.Equal(2, tabs.TabCount)
                End Sub)
        End Sub

        <Fact>
        Public Sub ExplainShowsThePlanAndKeepsTheStatement()
            WithMain(
                Sub(main)
                    Run(main, "select 1 as a, 2 as b")
                    ' Explain replaces the current sheet's grid with the plan but records the
                    ' statement like an ordinary run.
                    Run(main, "select 1", "mnuExplain")
                    Dim tab As QueryResultTab = Sheet(main)
                    Dim plan As DataGridColumnStyle = Styles(tab)(0)
                    Assert.Equal("QUERY PLAN", plan.HeaderText)
                    Using g As Graphics = tab.ResultGrid.CreateGraphics()
                        ' The plan column is at least as wide as the measured first plan line. The
                        ' upper bound of 1000 is this test's own limit.
                        Assert.InRange(plan.Width, g.MeasureString(CStr(Grid(tab)(0)(0)), tab.ResultGrid.Font).Width, 1000)
                    End Using
                    ' What the grid shows: the plan column alone, at that width.
                    Assert.Equal(1, tab.ResultGrid.VisibleColumnCount)
                    Assert.Equal(plan.Width, tab.ResultGrid.GetCellBounds(0, 0).Width)
                    ' History lists the newest statement first.
                    Assert.Equal({"select 1", "select 1 as a, 2 as b"}, tab.CommandHistory.Cast(Of String)())
                    ' Tag holds the sheet's latest statement.
                    Assert.Equal("select 1", tab.Tag)

                    ' A failing statement leaves the sheet's history and SQL alone.
                    Run(main, "select * from nosuch", "mnuExplain")
                    ' Boxes was cleared when WithMain began and the earlier selects added nothing,
                    ' so the error is the only entry.
                    Assert.Equal({"PGSQL-42P01 : relation ""nosuch"" does not exist"}, Boxes)
                    Assert.Equal("select 1", tab.Tag)

                    ' The new sheet is named Result1 because it is the second tab. Its history
                    ' starts with its first statement, and the first sheet's history is untouched.
                    Run(main, "select 2", "mnuExplainNewexecute")
                    Assert.Equal("Result1", Sheet(main).Text)
                    Assert.Equal({"select 2"}, Sheet(main).CommandHistory.Cast(Of String)())
                    Assert.Equal("QUERY PLAN", Styles(Sheet(main))(0).HeaderText)
                    Assert.Equal({"select 1", "select 1 as a, 2 as b"}, tab.CommandHistory.Cast(Of String)())
                End Sub)
        End Sub

        <Fact>
        Public Sub SheetsAreDeletedRenamedAndKeepTheirHistory()
            WithMain(
                Sub(main)
                    Dim tabs As TabControl = Part(Of TabControl)(main, "tabResult")
                    Dim editor As RichTextBox = Part(Of RichTextBox)(main, "rtfSQL")
                    ' Enabled states are set when the popup opens, so the test raises OnPopup
                    ' before reading them.
                    Dim popup As Action = Sub() Raise(Part(Of ContextMenu)(main, "cmnuSheet"), "OnPopup", EventArgs.Empty)
                    popup()
                    ' Before anything has run, both deleting the sheet and showing history are
                    ' disabled.
                    Assert.False(Part(Of MenuItem)(main, "mnuDeletesheet").Enabled)
                    Assert.False(Part(Of MenuItem)(main, "mnuShowHistory").Enabled)

                    Run(main, "select 1 as first")
                    ' A line break and a tab inside the statement exercise caption flattening.
                    Run(main, "select 2 as second" & vbLf & vbTab & ", 3 as third")
                    popup()
                    Dim history As MenuItem() = Part(Of MenuItem)(main, "mnuShowHistory").MenuItems.Cast(Of MenuItem)().ToArray()
                    ' Newest first. LF and tab each become one space, and the caption is cut after
                    ' 30 characters: 18 for "select 2 as second", 2 spaces, and 10 for ", 3 as
                    ' thi", followed by "...".
                    Assert.Equal({"select 2 as second  , 3 as thi...", "select 1 as first"}, history.Select(Function(m) m.Text))
                    ' Clicking a history item restores the full, unflattened text in the editor.
                    history(0).PerformClick()
                    Assert.Equal("select 2 as second" & vbLf & vbTab & ", 3 as third", editor.Text)

                    Run(main, "select 3", "mnuNewexecute")
                    editor.Text = "edited"
                    ' Each sheet remembers its own editor text. Switching back to sheet 0 restores
                    ' its last statement, and returning to sheet 1 restores the unexecuted edit.
                    tabs.SelectedIndex = 0
                    Assert.Equal("select 2 as second" & vbLf & vbTab & ", 3 as third", editor.Text)
                    tabs.SelectedIndex = 1
                    Assert.Equal("edited", editor.Text)

                    Input = "mine"
                    Click(main, "mnuRenamesheet")
                    ' A second rename answered with an empty input must leave the name "mine" in
                    ' place.
                    Input = ""
                    Click(main, "mnuRenamesheet")
                    Assert.Equal("mine", tabs.SelectedTab.Text)

                    popup()
                    ' Yes answers the delete confirmation box.
                    Answer = DialogResult.Yes
                    Click(main, "mnuDeletesheet")
                    Assert.Equal(1, tabs.TabCount)
                    ' Deleting the selected sheet "mine" leaves only the first sheet, still named
                    ' "Result".
                    Assert.Equal("Result", tabs.TabPages(0).Text)
                End Sub)
        End Sub

        <Fact>
        Public Sub EditMenuActsOnTheFocusedControl()
            WithMain(
                Sub(main)
                    Dim editor As RichTextBox = Part(Of RichTextBox)(main, "rtfSQL")
                    ' The array of enabled states below follows this order.
                    Dim items As String() = {"mnuPaste", "mnuCut", "mnuUndo", "mnuRedo", "mnuSelectall", "mnuCopy"}
                    Dim enabled As Func(Of Boolean()) = Function()
                                                           Raise(Part(Of MenuItem)(main, "mnuEdit"), "OnPopup", EventArgs.Empty)
                                                           Return items.Select(Function(n) Part(Of MenuItem)(main, n).Enabled).ToArray()
                                                       End Function
                    Run(main, "select 1")
                    main.ActiveControl = Sheet(main).ResultGrid
                    ' With the grid focused, only select all and copy are enabled.
                    Assert.Equal({False, False, False, False, True, True}, enabled())
                    main.ActiveControl = editor
                    Assert.Equal({True, True, True, True, True, True}, enabled())

                    editor.Text = "select 1"
                    Click(main, "mnuSelectall")
                    ' Select all covers all 8 characters of "select 1".
                    Assert.Equal(8, editor.SelectionLength)
                    Click(main, "mnuCopy")
                    ' Copy is done before cut, so paste below restores the text even if cut leaves
                    ' nothing on the clipboard.
                    Click(main, "mnuCut")
                    Assert.Equal("", editor.Text)
                    Click(main, "mnuPaste")
                    Assert.Equal("select 1", editor.Text)
                    ' Undo reverts the paste, and redo applies it again.
                    Click(main, "mnuUndo")
                    Assert.Equal("", editor.Text)
                    Click(main, "mnuRedo")
                    Assert.Equal("select 1", editor.Text)
                End Sub)
        End Sub

        <Fact>
        Public Sub NotifyShowsTheSenderAndChannel()
            WithMain(
                Sub(main)
                    ' The session listens and notifies in one statement, so the notification comes
                    ' from this same connection.
                    Run(main, "listen ch; notify ch, 'x'")
                    ' The sender PID equals this connection's own ProcessID, and the Message line
                    ' shows the channel name ch rather than the payload.
                    Assert.Equal("通知を受け取りました。" & NL & NL & "発信元PID : " & Program.Connection.ProcessID & NL & "Message : ch", Boxes(0))
                End Sub)
        End Sub

        <Fact>
        Public Sub AboutShowsTheServerAndRefusesAWrongCode()
            Dim version As String = Nothing
            ' These values are captured inside the steps and asserted only after WithMain returns,
            ' once every form is closed.
            Dim registerShown, registerStayedOpen As Boolean
            WithMain(
                Sub(main)
                    ' These four steps queue behind WithMain's two and run one per tick on the
                    ' newest visible form: the About form, then the register form, then whichever
                    ' form is newest after the refusal box has been answered, then About again.
                    Steps.Enqueue(Sub(about)
                                      version = Part(Of Label)(about, "lblDB").Text
                                      registerShown = Part(Of Button)(about, "cmdRegist").Visible
                                      Part(Of Button)(about, "cmdRegist").PerformClick()
                                  End Sub)
                    Steps.Enqueue(Sub(register)
                                      Part(Of TextBox)(register, "txtName").Text = "someone"
                                      Part(Of TextBox)(register, "txtCode").Text = "0123"
                                      Part(Of Button)(register, "cmdOK").PerformClick()
                                  End Sub)
                    Steps.Enqueue(Sub(register)
                                      registerStayedOpen = TypeOf register Is AboutForm
                                      register.Close()
                                  End Sub)
                    Steps.Enqueue(Sub(about) about.Close())
                    ' The About menu opens its form and the queued steps drive it. The body
                    ' returns once About is closed, and WithMain then closes the main window.
                    Click(main, "mnuHelpabout")
                End Sub)
            ' The entered name and code are what CheckLicense reads back, through its encryptor.
            Dim stored As String()
            Using des As New Security.Cryptography.TripleDESCryptoServiceProvider(),
                  reader As New IO.StreamReader(New Security.Cryptography.CryptoStream(IO.File.OpenRead(Program.LicenseFile()),
                      des.CreateEncryptor(Program.CipherKey, Program.CipherIv), Security.Cryptography.CryptoStreamMode.Read), Text.Encoding.Unicode)
                stored = {reader.ReadLine(), reader.ReadLine()}
            End Using
            ' The file is deleted so that other tests, which expect the licensed features to be
            ' locked, don't find it.
            IO.File.Delete(Program.LicenseFile())
            Assert.Equal({"someone", "0123"}, stored)
            Assert.StartsWith("PostgreSQL 1", version)
            Assert.True(registerShown)
            Assert.True(registerStayedOpen)
            Assert.Equal({"名前またはコードが正しくありません。"}, Boxes)
            ' With the file gone, CheckLicense must report the program as unlicensed.
            Assert.False(Program.CheckLicense())
        End Sub

        <Fact>
        Public Sub UnlicensedFileItemsAndHostVariablesAreLocked()
            WithMain(
                Sub(main)
                    Assert.All({"mnuOpenfile", "mnuSavefile", "mnuSaveas", "mnuSaveto"}, Sub(n) Assert.False(Part(Of MenuItem)(main, n).Enabled))
                    Assert.All({"tbrOpen", "tbrSave", "tbrSaveResult"}, Sub(n) Assert.False(Part(Of ToolBarButton)(main, n).Enabled))
                    ' Without a license, the host variable table cannot be edited.
                    Assert.False(Part(Of DataTable)(main, "pTable").DefaultView.AllowEdit)
                    main.ActiveControl = Part(Of DataGrid)(main, "dgVariable")
                    ' Focusing the variable grid may raise the restriction box more than once.
                    ' Distinct().Single() requires exactly one text, equal to pbyRestrictMessage
                    ' read as UTF-16.
                    Assert.Equal(Text.Encoding.Unicode.GetString(Part(Of Byte())(main, "pbyRestrictMessage")), Boxes.Distinct().Single())
                End Sub)
        End Sub

        <Fact>
        Public Sub ExitClosesTheMainWindow()
            Dim leftOpen As Boolean = True
            WithMain(Sub(main)
                         Click(main, "mnuExit")
                         leftOpen = main.Visible
                     End Sub)
            Assert.False(leftOpen)
            ' Exiting closes the main window and also the shared connection.
            Assert.Equal(ConnectionState.Closed, Program.Connection.State)
        End Sub

    End Class

End Namespace
