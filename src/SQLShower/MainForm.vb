' Main query window of a PostgreSQL client built on Windows Forms and Npgsql. SQL typed in rtfSQL
' runs through the shared Program.Command, together with the named host variables entered in the
' dgVariable grid, and row results fill the grid of one of several result tabs. RunCommand is the
' single execution path: ExecuteCommand, ExecuteNewCommand and Explain all feed it, and it shows
' the notices, completion text and errors gathered during a run only after the reader is closed.
' Each tab keeps its last SQL in Tag plus its own history, and OnChangeSelectedTab swaps the
' editor text between tabs, guided by pbTab_Selected_Suppressed, pbTabRemoved and
' pnPre_Selected_index. File commands save the editor text as SQL and the selected tab's rows as
' CSV, both in code page 932, while clipboard commands act late-bound on whichever text control
' has focus.
Option Explicit On 

Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports System.Text
Imports Npgsql
Imports App.Controls

Namespace SQLShower
    Partial Friend Class MainForm
        Inherits System.Windows.Forms.Form
#Region " Windows フォーム デザイナで生成されたコード "

        ''' <summary>
        ''' Builds the window in a fixed order. The connection handlers come first, and the shared
        ''' command is then bound to Program.Connection before any query runs. The context menu,
        ''' default tab and variable table are created last, after the designer controls exist.
        ''' </summary>
        Friend Sub New()
            MyBase.New()

            'この呼び出しは Windows フォーム デザイナで必要です。
            InitializeComponent()

            'InitializeComponent() 呼び出しの後で初期化を追加します。
            InitializeConnection()
            ' Each removed tab page sets pbTabRemoved, which tells the next OnChangeSelectedTab
            ' not to store editor text into the tab index that has just shifted.
            AddHandler Me.tabResult.ControlRemoved, AddressOf Me.evtTabResult_ControlRemoved

            Me.Text = Me.ProductName & Program.ProductDescription
            '-- アイコンの設定を行う.
            '\-----------------------------------------------------------------------/
            Dim asm As Assembly = Me.GetType().Assembly
            ' Loads the window icon from the embedded "SQLShower.Common" resource set of this
            ' assembly.
            Dim rm As New ResourceManager( _
                "SQLShower.Common" _
                , asm)
            Dim userAndDb As String = ""
            Me.Icon = CType(rm.GetObject("Icon.PostgreSQL"), System.Drawing.Icon)
            '-- Database名、User名を表示する。
            '\-----------------------------------------------------------------------/
            Try
                ' Binds the shared command to the shared connection. Every later RunCommand relies
                ' on this binding instead of setting the connection itself.
                Program.Command.Connection = Program.Connection
                userAndDb = userAndDb & " DB:" & Program.Connection.Database
            Catch ex As Exception
            Finally
                ' Runs in Finally, so the user name is still queried when reading the database
                ' name failed. A failure here is swallowed too, and the USER part is then simply
                ' left out.
                Try
                    Program.Command.CommandText = "select current_user;"
                    ' Any NOTICE raised by this query is appended to psNoticeText through
                    ' pop_notice and stays there until the next RunCommand shows it.
                    userAndDb &= " USER:" & Program.Command.ExecuteScalar()
                Catch ex As Exception
                End Try
            End Try
            ' The server version is compared as a number. For example, a version converting to 7.2
            ' hides all three explain menu entries, while 7.3 or above leaves them visible.
            If Convert.ToDouble(Program.GetServerVersion()) < 7.3 Then
                Me.mnuExplain.Visible = False
                Me.mnuExplainNewexecute.Visible = False
                Me.mnuSeparatorExplain.Visible = False
            End If
            Try
                ' If both lookups failed, userAndDb is still empty, Substring(1) throws, and the
                ' status panel keeps its previous text.
                Me.sbpUserName.Text = userAndDb.Substring(1)
            Catch ex As Exception
            End Try
            '-- シート用contextmenuの初期化を行う.
            '\-----------------------------------------------------------------------/
            Me.mnuDeletesheet = New MenuItem("削除(&D)")
            ' The four sheet menu items are created in code rather than by the designer. OnPopup
            ' fills the history item's submenu each time the menu opens.
            Me.mnuRenamesheet = New MenuItem("名前の変更(&R)")
            Me.mnuSeparatorsheet = New MenuItem("-")
            Me.mnuShowHistory = New MenuItem("実行履歴(&H)")

            '-- イベントハンドラの設定.
            AddHandler Me.mnuDeletesheet.Click, New System.EventHandler(AddressOf Me.OnclickDeleteSheet)
            ' Only delete and rename get click handlers here. The history item acts only through
            ' the SnippetMenuItem children that OnPopup adds.
            AddHandler Me.mnuRenamesheet.Click, New System.EventHandler(AddressOf Me.OnclickRenameSheet)
            '-- メニュー階層の設定.
            Me.cmnuSheet.MenuItems.Add(Me.mnuDeletesheet)
            Me.cmnuSheet.MenuItems.Add(Me.mnuRenamesheet)
            Me.cmnuSheet.MenuItems.Add(Me.mnuSeparatorsheet)
            Me.cmnuSheet.MenuItems.Add(Me.mnuShowHistory)
            '-- contextmenuの設定.
            Me.tabResult.ContextMenu = Me.cmnuSheet

            '-- デフォルトのtabpageを追加する.
            '\-----------------------------------------------------------------------/
            Dim tpDefault As QueryResultTab = New QueryResultTab()
            ' A tab page must exist before RunCommand or OnChangeSelectedTab runs, because both
            ' cast tabResult.SelectedTab to QueryResultTab.
            Me.tabResult.TabPages.Add(tpDefault)
            tpDefault.Text = "Result"

            ' Applies the license state to the file menus and to whether the variable grid can be
            ' edited.
            EnableControls()

            ' The handler is attached before the columns exist, so any later edit to a variable
            ' cell sets pbVariableChanged.
            AddHandler Me.pTable.ColumnChanged, AddressOf Me.OnChangeValueGrid

            Dim colcnt As Integer
            ' Creates and adds only slots 0 and 1 of pColumns, which give the name and value
            ' columns.
            For colcnt = 0 To 1
                Me.pColumns(colcnt) = New DataColumn()
                Me.pTable.Columns.Add(pColumns(colcnt))
            Next
            ' RunCommand reads host variables by these exact column names, so renaming a column
            ' here means changing the lookups there as well.
            Me.pColumns(0).ColumnName = "変数名"
            Me.pColumns(1).ColumnName = "値"

            Me.dgVariable.DataSource = Me.pTable
            ' The array is released once the columns belong to pTable, and code afterwards reaches
            ' the columns only through pTable.
            Me.pColumns = Nothing
        End Sub

#End Region

        Private mnuDeletesheet As System.Windows.Forms.MenuItem
        Private mnuRenamesheet As System.Windows.Forms.MenuItem
        Private mnuSeparatorsheet As System.Windows.Forms.MenuItem
        Private mnuShowHistory As System.Windows.Forms.MenuItem

        ''' <summary>
        ''' Path of the last successful SQL save. SaveTextFile2 overwrites it, and the Save As
        ''' dialog shows it as the default name. It is Nothing until the first save, and VB compares
        ''' Nothing as equal to "", so the first plain save still opens the dialog.
        ''' </summary>
        Private psSSQLFile As String
        ''' <summary>
        ''' Path of the last CSV export, offered as the default file name in the next export dialog.
        ''' </summary>
        Private psSResultFile As String
        ''' <summary>
        ''' Host variable table bound to dgVariable. Each row with a non-blank name becomes a
        ''' command parameter in RunCommand.
        ''' </summary>
        Private pTable As DataTable = New System.Data.DataTable("Variable")
        Private pColumns(2) As System.Data.DataColumn

        ''' <summary>
        ''' Set to True by OnChangeValueGrid on every change to a variable cell.
        ''' </summary>
        Private pbVariableChanged As Boolean = False
        '-- 入力を受け付けない時に表示する文字列.
        '\-----------------------------------------------------------------------/
        Private pbyRestrictMessage() As [Byte] _
            = New [Byte]() _
            {9, &H59, &H70, &H65, &H6E, &H30, &H54, 48, 41, &H52, 40, &H75, &H6F, 48, &HE9, 48, _
              164, 48, &HBB, 48, &HF3, 48, &HB9, 48, 123, &H76, 50, &H93, &H4C, 48, &HC5, 95, _
              &H81, &H89, 103, 48, 89, 48, 2, 48}
        ''' <summary>
        ''' Like pbyRestrictMessage above, this array is turned into text with Encoding.Unicode
        ''' (UTF-16) in OnEnterDataGrid, where it serves as the dialog caption.
        ''' </summary>
        Private pbyRestrictCaption() As [Byte] _
            = New [Byte]() _
            {183, 48, 167, 48, 162, 48, 166, 48, 167, 48, 162, 48, 95, 106, &HFD, &H80}

        ''' <summary>
        ''' Holds the notices received during a command. RunCommand shows this text and then clears
        ''' it in its Finally block.
        ''' </summary>
        Private psNoticeText As String = ""
        ''' <summary>
        ''' Holds the completion message set by UpdatedRecordsAll. It is shown only when no notice
        ''' text is pending, and is cleared after each run.
        ''' </summary>
        Private psCompletionText As String = ""
        Private pbInitialTarget As String = ""
        Private pbInitialRole As String = ""
        Private pbInitialSchema As String = ""
        '-- evrform関連(タブページ関連)
        '\-----------------------------------------------------------------------/
        Private pnPre_Selected_index As Integer = 0
        ''' <summary>
        ''' True while RunCommand runs. Selection changes caused by adding a result tab then leave
        ''' the editor text alone, while still updating pnPre_Selected_index.
        ''' </summary>
        Private pbTab_Selected_Suppressed As Boolean = False
        '-- trueの時タブページ削除直後.
        '\-----------------------------------------------------------------------/
        Private pbTabRemoved As Boolean = False

#Region "vbSQL関連"


        '\***********************************************************************/
        '\* 名称    : InitializeConnection().
        '\* 機能    : connectionのNOTICE及びNOTIFYに対する
        '\*         : イベントハンドラの設定を行う.
        '\***********************************************************************/
        Private Sub InitializeConnection()
            ' Both handlers are attached to the shared Program.Connection, so they fire for every
            ' command that runs on that connection.
            AddHandler Program.Connection.Notice, New NoticeEventHandler(AddressOf Me.pop_notice)
            AddHandler Program.Connection.Notification, New NotificationEventHandler(AddressOf evtSqlNotification)
        End Sub


        '\***********************************************************************/
        '\* 名称    : pop_notice().
        '\* 機能    : ServerがNOTICEをひろった時に呼び出されるdelegate.
        '\*         : バックエンドが発行するNOTICEを横取りする.
        '\* 作成日  : 2006.9.20
        '\***********************************************************************/
        Private Sub pop_notice(ByVal sender As Object, ByVal e As NpgsqlNoticeEventArgs)
            ' Each notice is prefixed with NewLine. RunCommand drops that leading NewLine before
            ' showing the text. For example, a single notice "x" is stored as NewLine + "x" and
            ' shown as "x".
            Me.psNoticeText = Me.psNoticeText & System.Environment.NewLine & e.Notice.MessageText
        End Sub


#End Region

        '\***********************************************************************/
        '\* 名称    : evtSqlNotification().
        '\* 機能    : LISTENより、NOTIFYを受信した時に呼ばれる。
        '\***********************************************************************/
        Private Shared Sub evtSqlNotification(ByVal sender As Object, ByVal e As NpgsqlNotificationEventArgs)

            ' The dialog shows the sending backend's process id and the channel name (Condition)
            ' of the NOTIFY.
            Dim tmpMessage As String = "通知を受け取りました。" & _
            System.Environment.NewLine & System.Environment.NewLine & _
            "発信元PID : " & e.PID & _
            System.Environment.NewLine & "Message : " & e.Condition
            ' Shared method, so the dialog is shown without an owner window.
            MessageBox.Show(tmpMessage, "LISTEN", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub


        '\***********************************************************************/
        '\* 名称    : tbrMain_ButtonClick().
        '\* 機能    : ツールバーのボタンに応じた処理を行う.
        '\***********************************************************************/
        Private Sub tbrMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
            ' Dispatches on the toolbar button's Tag string. A Tag that matches none of the cases
            ' does nothing.
            Select Case e.Button.Tag
                Case "FileOpen"
                    Me.OpenTextFile()
                Case "FileSave"
                    Me.SaveTextFile2()
                Case "FileSaveas"
                    Me.SaveAsTextFile()
                Case "FileSavetable"
                    Me.SaveResultFile()
                Case "ExecuteExecute"
                    Me.ExecuteCommand()
                Case "ExecuteNewexecute"
                    Me.ExecuteNewCommand()
                Case "EditCopy"
                    Me.CopyText()
                Case "EditCut"
                    Me.CutText()
                Case "EditPaste"
                    Me.PasteText()
                Case "EditUndo"
                    Me.UndoText()
                Case "EditRedo"
                    Me.RedoText()
            End Select
        End Sub


        '\***********************************************************************/
        '\* 名称    : mnuExec_Click().
        '\* 機能    : 実行メニュー.
        '\***********************************************************************/
        Private Sub mnuExec_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ExecuteCommand()
        End Sub


        '\***********************************************************************/
        '\* 名称    : mnuHelpabout_Click().
        '\* 機能    : Aboutボックス表示メニュー.
        '\***********************************************************************/
        Private Sub mnuHelpabout_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The About dialog is modal, and the license check runs again after it closes, so the
            ' file menus reflect whatever Program.CheckLicense returns at that point.
            Dim dlgAbout As AboutForm2 = New AboutForm2()
            dlgAbout.ShowDialog()
            Me.EnableControls()
        End Sub


        '\***********************************************************************/
        '\* 名称    : mnuNewexecute_Click().
        '\* 機能    : 新しいSheetに実行するメニュー.
        '\***********************************************************************/
        Private Sub mnuNewexecute_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ExecuteNewCommand()
        End Sub


        '\***********************************************************************/
        '\* 名称    : ExecuteCommand().
        '\* 機能    : commandの実行を行う.
        '\***********************************************************************/
        Private Sub ExecuteCommand()
            ' Runs the whole editor text into the current tab, replacing that tab's earlier grid
            ' contents.
            Me.RunCommand(CType(Me.tabResult.SelectedTab, QueryResultTab), rtfSQL.Text)
        End Sub


        '\***********************************************************************/
        '\* 名称    : ExecuteNewCommand().
        '\* 機能    : タブページを作成した上でcommandの実行を行う.
        '\***********************************************************************/
        Private Sub ExecuteNewCommand()
            ' The new page is not added to tabResult here. RunCommand adds it only when the
            ' statement returns columns, so a failed or non-row statement leaves no new tab.
            Dim TabPageNew As QueryResultTab = New QueryResultTab()
            Try
                ' The title comes from the count before adding. For example, with one existing tab
                ' the text is "Result1", while RunCommand later sets the page's Name to "Result2".
                TabPageNew.Text = "Result" & Me.tabResult.TabPages.Count
                Me.RunCommand(TabPageNew, rtfSQL.Text, True)
            Catch exp As Exception
                MessageBox.Show(exp.ToString(), "エラー")
            End Try
        End Sub


        '\***********************************************************************/
        '\* 名称    : RunCommand().
        '\* 機能    : commandの実行を行う.
        '\* 引数    : _TabPage_     : QueryResultTabオブジェクト.
        '\*         : _sql_         : SQL文.
        '\*         : _isNewCreate_ : タブページを新規作成するか否か.  
        '\*         : _isUseHostVariable_ : host変数を使用するか否か.  
        '\*         : _isRegistExecuteCommand_ : 実行コマンドの履歴に登録するか否か.
        '\* 返り値  :  1 : 編集実行時  
        '\*         :  0 : selectの実行時 
        '\*         : -1 : エラー時.
        '\***********************************************************************/
        Private Overloads Function RunCommand(ByVal _TabPage_ As QueryResultTab _
                                              , ByVal _sql_ As String _
                                              , Optional ByVal _isNewCreate_ As Boolean = False _
                                              , Optional ByVal _isUseHostVariable_ As Boolean = True _
                                              , Optional ByVal _isRegistExecuteCommand_ As Boolean = True _
                                             ) As Integer
            '-- タブ選択時の処理を抑止する.
            '\-----------------------------------------------------------------------/
            Me.pbTab_Selected_Suppressed = True
            ' Flow: bind the SQL and host variables to the shared command, execute a reader,
            ' rebuild the tab's table and column styles for a row set or report the affected
            ' count, and finally close the reader and show any notice, completion or error
            ' dialogs. Return values are 1 for an affected count of zero or more, -1 after any
            ' failure or an unknown count, and 0 otherwise, which includes both row results and
            ' the -1 "all" count.
            Dim result As Integer = 0
            Dim dr As NpgsqlDataReader = Nothing
            Dim row As System.Data.DataRow
            Dim ExeErrMsg As String = ""
            Dim x As Integer
            Dim dta As System.Data.DataTable
            Dim tmpStyle As DataGridTableStyle
            Dim column As DataColumn
            Dim colstyle As NullTextColumn
            Dim typeName As String
            Dim values() As Object
            Dim paramname As String
            Dim paramvalue As String
            Dim cmmd As Npgsql.NpgsqlCommand

            Try
                ' The wait cursor is reset to the default in Finally, on both the success and the
                ' failure paths.
                Cursor = Cursors.WaitCursor
                Me.rtfSQL.Select()
                ' The command object is shared across all runs. Resetting CommandText and clearing
                ' Parameters keeps nothing from the previous statement.
                cmmd = Program.Command
                cmmd.CommandText = _sql_
                cmmd.Parameters.Clear()
                If _isUseHostVariable_ Then
                    'host変数の反映を行う.
                    '\-----------------------------------------------------------------------/
                    For x = 0 To Me.pTable.Rows.Count - 1
                        ' Names are trimmed but values are not, and every value is passed as a
                        ' string. A cell holding DBNull becomes "" through ToString.
                        paramname = Me.pTable.Rows.Item(x)("変数名").ToString().Trim()
                        paramvalue = Me.pTable.Rows.Item(x)("値").ToString()
                        ' Rows with a blank name are skipped, so an empty trailing row in the grid
                        ' adds no parameter.
                        If paramname.Length > 0 Then
                            cmmd.Parameters.AddWithValue(paramname, paramvalue)
                        End If
                    Next
                End If
                ' An empty or blank statement is reported by the ArgumentOutOfRangeException catch below.
                If _sql_.Trim().Length = 0 Then Throw New ArgumentOutOfRangeException("_sql_")
                ' Any server error thrown here skips the history, Tag and grid steps and goes
                ' straight to the NpgsqlException handler.
                dr = cmmd.ExecuteReader()
                cmmd = Nothing

                ' The statement is logged only after it executed without error.
                If _isRegistExecuteCommand_ Then
                    '-- 実行履歴に追加する.
                    '\-----------------------------------------------------------------------/
                    _TabPage_.InsertSqlLog(_sql_)
                End If

                ' A FieldCount above zero marks a row set. Otherwise RecordsAffected decides
                ' between the "all done" message (-1) and an updated-row count.
                Dim ncnt As Integer = dr.RecordsAffected
                Dim ccnt As Integer = dr.FieldCount
                If ccnt > 0 Then
                    ' The tab's own ResultTable is reused. The grid is unbound, unsorted and
                    ' emptied before the columns are rebuilt, and bound again only after every row
                    ' is loaded.
                    dta = _TabPage_.ResultTable
                    _TabPage_.ResultGrid.DataSource = Nothing
                    dta.DefaultView.Sort = ""
                    dta.Rows.Clear()
                    dta.Clear()
                    _TabPage_.ResultGrid.TableStyles.Clear()

                    tmpStyle = New DataGridTableStyle()
                    ' Row header width in pixels for the rebuilt grid style.
                    tmpStyle.RowHeaderWidth = 17

                    ' Columns are rebuilt for every row set, so each run may have a different
                    ' shape from the tab's previous result.
                    dta.Columns.Clear()
                    '-- テーブル構造の設定を行う.
                    '\-----------------------------------------------------------------------/
                    For x = 0 To ccnt - 1
                        column = New System.Data.DataColumn()
                        colstyle = New NullTextColumn()
                        ' Type names are lowercased before matching. Names not listed below keep
                        ' the column's default DataType, String, and the plain NullTextColumn
                        ' style.
                        typeName = dr.GetDataTypeName(x).ToLower()
                        ' Numeric types get a .NET numeric column and a CenteredTextColumn style.
                        ' For example, "oid" maps to Int64 and "money" maps to Decimal.
                        If typeName = "tinyint" _
                        OrElse typeName = "int2" _
                        OrElse typeName = "smallint" _
                        OrElse typeName = "int4" _
                        OrElse typeName = "int" _
                        OrElse typeName = "integer" _
                        OrElse typeName = "int8" _
                        OrElse typeName = "bigint" _
                        OrElse typeName = "number" _
                        OrElse typeName = "numeric" _
                        OrElse typeName = "decimal" _
                        OrElse typeName = "money" _
                        OrElse typeName = "smallmoney" _
                        OrElse typeName = "float4" _
                        OrElse typeName = "real" _
                        OrElse typeName = "float8" _
                        OrElse typeName = "float" _
                        OrElse typeName = "double precision" _
                        OrElse typeName = "oid" _
                        Then
                            If typeName = "tinyint" Then
                                column.DataType = Type.GetType("System.Byte")
                            ElseIf typeName = "int2" _
                            OrElse typeName = "smallint" Then
                                column.DataType = Type.GetType("System.Int16")
                            ElseIf typeName = "int4" _
                            OrElse typeName = "int" _
                            OrElse typeName = "integer" Then
                                column.DataType = Type.GetType("System.Int32")
                            ElseIf typeName = "int8" _
                            OrElse typeName = "bigint" _
                            OrElse typeName = "oid" Then
                                column.DataType = Type.GetType("System.Int64")
                            ElseIf typeName = "number" _
                            OrElse typeName = "numeric" _
                            OrElse typeName = "decimal" _
                            OrElse typeName = "money" _
                            OrElse typeName = "smallmoney" Then
                                column.DataType = Type.GetType("System.Decimal")

                            ElseIf typeName = "float4" _
                            OrElse typeName = "real" Then
                                column.DataType = Type.GetType("System.Single")

                            ElseIf typeName = "float8" _
                            OrElse typeName = "float" _
                            OrElse typeName = "double precision" Then
                                column.DataType = Type.GetType("System.Double")

                            End If
                            ' Replaces the NullTextColumn created at the top of the loop, so
                            ' numeric columns use the centered style.
                            colstyle = New CenteredTextColumn()
                        ElseIf typeName = "date" _
                         OrElse typeName = "datetime" _
                         OrElse typeName = "timestamp" _
                         OrElse typeName = "timestamp without time zone" _
                         OrElse typeName = "time" _
                         OrElse typeName = "smalldatetime" _
                         OrElse typeName = "timestamptz" _
                         OrElse typeName = "timetz" _
                         OrElse typeName = "timestamp with time zone" _
                         OrElse typeName = "timestamp with local time zone" _
                         Then
                            ' Date and time types all get DateTime columns. "datetime" and
                            ' "timestamp with local time zone" get no format string.
                            If typeName = "date" Then
                                colstyle.Format = "d"
                            ElseIf typeName = "timestamp" _
                            OrElse typeName = "timestamp without time zone" Then
                                colstyle.Format = "G"
                            ElseIf typeName = "smalldatetime" Then
                                colstyle.Format = "g"
                            ElseIf typeName = "timestamptz" Then
                                colstyle.Format = "yyyy/MM/dd H:mm:sszz"
                            ElseIf typeName = "timestamp with time zone" Then
                                colstyle.Format = "yyyy/MM/dd H:mm:sszzz"
                            ElseIf typeName = "time" Then
                                colstyle.Format = "T"
                            ElseIf typeName = "timetz" Then
                                colstyle.Format = "H:mm:sszz"
                            End If
                            column.DataType = Type.GetType("System.DateTime")

                        ElseIf typeName = "raw" Then
                        End If

                        ' Headers come from the result's field names. The table columns themselves
                        ' stay nameless apart from the default names.
                        dta.Columns.Add(column)
                        colstyle.HeaderText = dr.GetName(x)
                        ' For example, the third field (x = 2) maps to "Column3".
                        colstyle.MappingName = "Column" & Convert.ToString(x + 1)

                        tmpStyle.GridColumnStyles.Add(colstyle)

                        colstyle = Nothing
                        column = Nothing
                    Next

                    ' The new tab is added only here, after the reader succeeded and returned
                    ' columns. pbTab_Selected_Suppressed is still True, so this selection change
                    ' does not overwrite the editor text.
                    If _isNewCreate_ Then
                        Me.tabResult.TabPages.Add(_TabPage_)
                        Me.tabResult.SelectedIndex = Me.tabResult.TabPages.Count - 1

                        Me.tabResult.SelectedTab.Name = "Result" & Me.tabResult.TabPages.Count
                    End If

                    ' Each row's values are copied into a new array. Raw and bytea values are
                    ' converted to strings, and all other values, including DBNull, go in
                    ' unchanged.
                    Do While dr.Read()
                        row = dta.NewRow()

                        With dr
                            values = New Object(ccnt - 1) {}
                            .GetValues(values)
                            For x = 0 To ccnt - 1
                                ' The type name is read again for each cell of each row to choose
                                ' the conversion.
                                typeName = .GetDataTypeName(x).ToLower()

                                If (typeName = "raw") Then
                                    '-- byte配列を文字列に置き換える
                                    row.Item(x) = HexConverter.ToHexString(values(x))
                                ElseIf (typeName = "bytea") Then
                                    '-- byte配列を文字列に置き換える
                                    row.Item(x) = HexConverter.ToByteaString(values(x))
                                Else
                                    row.Item(x) = values(x)
                                End If

                            Next
                        End With

                        dta.Rows.Add(row)
                        row = Nothing
                    Loop
                    ' Binding happens after every row is added, so the grid sees only the finished
                    ' table.
                    _TabPage_.ResultGrid.DataSource = _TabPage_.ResultTable
                    ' The style is added after binding: a bound grid takes a newly added style as its
                    ' current one, where one added while unbound may keep showing the old columns.
                    _TabPage_.ResultGrid.TableStyles.Add(tmpStyle)
                    'レコード選択数の出力.
                    '\-----------------------------------------------------------------------/
                    Me.sbpMessage.Text = dta.Rows.Count & "行選択しました。"
                    ' Only the local reference is dropped, and the table stays with the tab.
                    dta = Nothing
                ElseIf ncnt = -1 Then
                    ' This only sets psCompletionText, which the Finally block shows. The result
                    ' stays 0.
                    Me.UpdatedRecordsAll()
                ElseIf ncnt >= 0 Then
                    ' Any count of zero or more, including 0, shows the updated-rows dialog at
                    ' once and returns 1.
                    Me.UpdatedRecords(ncnt)
                    result = 1
                Else
                    ' Reached only for a negative count other than -1.
                    MessageBox.Show("Database Information", "SQL Typeが不明です。", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                    result = -1
                End If

                '-- タグに最後に実行したコマンドを設定する
                '\-----------------------------------------------------------------------/
                If _isRegistExecuteCommand_ Then
                    ' The tab's Tag keeps the SQL that last ran, and OnChangeSelectedTab puts that
                    ' text back into the editor when the tab is selected again. Explain passes
                    ' False here and sets Tag itself to the SQL without its prefix.
                    _TabPage_.Tag = _sql_
                End If

            Catch exp As NpgsqlException
                Dim errcode As String = ""
                Dim pgexp As PostgresException = TryCast(exp, PostgresException)
                ExeErrMsg = exp.Message
                ' The SQLSTATE is added only when the server sent one. For example, code 42P01 gives
                ' "PGSQL-42P01 : " followed by the message, then the hint on a new line if there
                ' is one.
                If pgexp IsNot Nothing Then
                    errcode = "-" & pgexp.SqlState
                    ExeErrMsg = pgexp.MessageText
                End If
                ExeErrMsg = "PGSQL" & errcode & " : " & ExeErrMsg
                If pgexp IsNot Nothing AndAlso pgexp.Hint <> "" Then
                    ExeErrMsg = ExeErrMsg & System.Environment.NewLine & pgexp.Hint
                End If
                result = -1
            Catch exp As System.ArgumentOutOfRangeException
                ' Any ArgumentOutOfRangeException raised in the Try block gets this same "no SQL
                ' entered" message, not only the one thrown for blank input.
                ExeErrMsg = "SQL文が入力されていません。"
                result = -1
            Catch e As Exception
                ' Other exceptions are only logged through Program.LogException. No error dialog
                ' is shown for them.
                Program.LogException(e, "")
                result = -1
            Finally
                Try
                    ' dr is still Nothing when execution never reached ExecuteReader. Close then
                    ' throws, the error is swallowed, and the result is forced to -1.
                    dr.Close()
                Catch ex As Exception
                    result = -1
                End Try
                dr = Nothing
                ' Notices win over the completion text, so only one information dialog appears.
                ' The NewLine that pop_notice puts before every notice is stripped only from the
                ' first one.
                If Me.psNoticeText.Length > 0 Then
                    MessageBox.Show(Me.psNoticeText.Substring(System.Environment.NewLine.Length), "Database Information", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf Me.psCompletionText.Length > 0 Then
                    MessageBox.Show(Me.psCompletionText, "Database Information", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' Both buffers are cleared after every run, so notices never carry over into the
                ' next command's dialog.
                Me.psNoticeText = ""
                Me.psCompletionText = ""
                If ExeErrMsg.Length > 0 Then
                    ' The error dialog comes after any information dialog. For example, a failing
                    ' statement that raised a NOTICE first shows the notice, then the error.
                    MessageBox.Show(ExeErrMsg, "Database Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                ExeErrMsg = ""
                Cursor = Cursors.Default
            End Try
            ' Reset outside Try, after Finally has restored the cursor, so later tab switches
            ' again swap the editor text.
            Me.pbTab_Selected_Suppressed = False
            Return result
        End Function


        '\***********************************************************************/
        '\* 名称    : UpdatedRecords().
        '\* 機能    : Update成功モジュール.
        '\***********************************************************************/
        Private Sub UpdatedRecords(ByVal nUpdated As Integer)
            ' Shown during execution, before the Finally block, so this dialog comes before any
            ' notice dialog for the same statement.
            MessageBox.Show(nUpdated & "行更新しました。", "Database Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.sbpMessage.Text = nUpdated & "行更新しました。"
        End Sub


        '\***********************************************************************/
        '\* 名称    : UpdatedRecordsAll().
        '\* 機能    : 処理完了メッセージを設定する.
        '\***********************************************************************/
        Private Sub UpdatedRecordsAll()
            ' Unlike UpdatedRecords, this neither shows a dialog immediately nor changes the
            ' status bar.
            Me.psCompletionText = "処理が完了しました。"
        End Sub


#Region "タブページ関連."


        Private Sub OnclickDeleteSheet(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim str As String = "[ " & Me.tabResult.SelectedTab.Text & " ]シートを削除します。" _
            & System.Environment.NewLine & "よろしいですか？"
            ' Removing the page raises ControlRemoved, which sets pbTabRemoved before the
            ' selection change that follows. OnPopup disables this item when only one tab remains.
            If MessageBox.Show(str, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Me.tabResult.TabPages.Remove(Me.tabResult.SelectedTab)
            End If
        End Sub


        Private Sub OnclickRenameSheet(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim f As InputBoxForm = New InputBoxForm
            ' The current tab text, trimmed, is offered as the default.
            Dim nm As String = f.PromptForInput("シート名を入力してください。", "シート名の変更", Me.tabResult.SelectedTab.Text.Trim())
            ' An empty answer leaves the text unchanged. Only Text is renamed, not the page's
            ' Name.
            If nm <> "" Then
                Me.tabResult.SelectedTab.Text = nm
            End If
        End Sub


        '\***********************************************************************/
        '\* 名称    : OnMouseDownTabPage().
        '\* 機能    : クリック箇所に存在するタブにフォーカスを当てる.
        '\***********************************************************************/
        Private Sub OnMouseDownTabPage(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim i As Integer
            Try
                With sender
                    ' Scans tabs from the last one back and selects the first whose left edge is
                    ' at or before the click. For example, with left edges 2, 60 and 130, a click
                    ' at X = 90 selects index 1.
                    For i = .TabPages.Count - 1 To 0 Step -1
                        ' sender is late-bound, so getTabRect and left are resolved at run time.
                        If .getTabRect(i).left <= e.X Then
                            .SelectedIndex = i
                            Exit For
                        End If
                    Next
                End With
            Catch exp As Exception
                MessageBox.Show(exp.ToString())
            End Try
        End Sub

#End Region

#Region "ポップアップメニュー関連."


        '\***********************************************************************/
        '\* 名称    : OnPopup().
        '\* 機能    : シートのcontextmenu表示時の処理を行う.
        '\***********************************************************************/
        Private Sub OnPopup(ByVal sender As Object, ByVal e As System.EventArgs)
            '-- 削除メニューの処理.
            '\-----------------------------------------------------------------------/
            If Me.tabResult.TabCount = 1 Then
                'タブページが１つであれば、選択タブ削除の実行を抑止.
                '\-----------------------------------------------------------------------/
                Me.mnuDeletesheet.Enabled = False
            Else
                ' Deleting stays possible only while two or more tabs exist, so the sheet menu
                ' never removes the last tab.
                Me.mnuDeletesheet.Enabled = True
            End If

            Dim mnu As SnippetMenuItem
            Dim allCommand As String
            Dim SelectedTab As QueryResultTab = CType(Me.tabResult.SelectedTab, QueryResultTab)

            ' The history submenu is rebuilt from the selected tab's CommandHistory each time the
            ' menu opens.
            Me.mnuShowHistory.MenuItems.Clear()
            For Each allCommand In SelectedTab.CommandHistory
                ' Listing stops at the first Nothing entry, so no entries after it are shown.
                If allCommand Is Nothing Then
                    Exit For
                End If
                ' Each item is given rtfSQL together with one stored command.
                mnu = New SnippetMenuItem(Me.rtfSQL, allCommand)
                Me.mnuShowHistory.MenuItems.Add(mnu)
            Next

            ' An empty history disables the submenu item.
            If Me.mnuShowHistory.MenuItems.Count = 0 Then
                Me.mnuShowHistory.Enabled = False
            Else
                Me.mnuShowHistory.Enabled = True
            End If

        End Sub


        Private Sub OnExit(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Shows the text of the sender object.
            MessageBox.Show(sender.ToString)
        End Sub


#End Region


        Private Sub mnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Closes this form and then ends the whole application message loop.
            Me.Close()
            Application.Exit()
        End Sub


        '\***********************************************************************/
        '\* 名称    : mnuSaveasfile_Click().
        '\* 機能    : 名前をつけてファイルを保存するメニュー.
        '\***********************************************************************/
        Private Sub mnuSaveasfile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            SaveAsTextFile()
        End Sub


        '\***********************************************************************/
        '\* 名称    : SaveAsTextFile().
        '\* 機能    : 名前をつけて保存を行う.
        '\***********************************************************************/
        Private Sub SaveAsTextFile()
            ' An empty path makes SaveTextFile open the Save As dialog.
            SaveTextFile("")
        End Sub


        '\***********************************************************************/
        '\* 名称    : mnuSavefile_Click().
        '\* 機能    : ファイルを保存するメニュー.
        '\***********************************************************************/
        Private Sub mnuSavefile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            SaveTextFile2()
        End Sub


        '\***********************************************************************/
        '\* 名称    : SaveTextFile2().
        '\* 機能    : 上書き保存を行う.
        '\***********************************************************************/
        Private Sub SaveTextFile2()
            Try
                ' Passes the last saved path. When that is still Nothing, it compares equal to ""
                ' in SaveTextFile and the dialog opens.
                SaveTextFile(Me.psSSQLFile)
            Catch exp As Exception
                MessageBox.Show(exp.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


        '\***********************************************************************/
        '\* 名称    : SaveTextFile().
        '\* 機能    : テキストファイルを保存する.
        '\*         : ダイアログを表示する場合はpstr_path_に""を入力
        '\***********************************************************************/
        Private Sub SaveTextFile(Optional ByVal pstr_path_ As String = "")
            ' Writes the editor text to the given path, or to one chosen in the dialog when the
            ' path is empty. A cancelled dialog writes nothing and keeps psSSQLFile as it was.
            Dim dt_ As StreamWriter = Nothing
            Try
                '名前が設定されていない場合、名前を付けてを開く.
                '\-----------------------------------------------------------------------/
                If pstr_path_ = "" Then
                    Me.dfSavefile.Filter = "SQL文 (*.sql)|*.sql"
                    ' Offers the last saved file as the default name.
                    Me.dfSavefile.FileName = Me.psSSQLFile
                    If Me.dfSavefile.ShowDialog() = DialogResult.OK Then
                        pstr_path_ = Me.dfSavefile.FileName
                    End If
                End If
                '\-----------------------------------------------------------------------/
                '保存処理.
                If pstr_path_ <> "" Then
                    ' Overwrites the file (append is False) using code page 932, the Japanese
                    ' Shift-JIS encoding.
                    dt_ = New StreamWriter(pstr_path_, False, Encoding.GetEncoding(932))
                    dt_.Write(rtfSQL.Text)
                    dt_.Close()
                    ' The remembered path changes only after a successful write.
                    Me.psSSQLFile = pstr_path_
                End If
            Catch exp As IOException
                ' I/O errors show only their message, while any other error shows its full text.
                MessageBox.Show(exp.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch exp As Exception
                MessageBox.Show(exp.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Try
                    ' A write that fails before Close leaves the file open, so it is closed here.
                    ' dt_ is Nothing when the dialog was cancelled, and a second failure to flush
                    ' the same text, already reported above, is ignored.
                    If dt_ IsNot Nothing Then dt_.Close()
                Catch exp As Exception
                End Try
                dt_ = Nothing
            End Try
        End Sub


        '\***********************************************************************/
        '\* 名称    : mnuSaveto_Click().
        '\* 機能    : テーブルの保存メニュー.
        '\***********************************************************************/
        Private Sub mnuSaveto_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            SaveResultFile()
        End Sub


        '\***********************************************************************/
        '\* 名称    : SaveResultFile().
        '\* 機能    : 実行結果をCSVファイルに保存する.
        '\***********************************************************************/
        Private Sub SaveResultFile()
            ' Exports the selected tab's bound table as CSV in code page 932. The header row comes
            ' from the first grid style's column headers, and one line is written per table row.
            Dim i As Integer
            Dim j As Integer
            Dim breturn As String
            Dim tp As QueryResultTab
            Dim sbuf As String
            Dim dt As StreamWriter = Nothing
            Dim br() As [Byte] = New Byte(1) {}
            br(0) = 10
            br(1) = 0
            ' breturn replaces Environment.NewLine inside a header or value.
            breturn = Encoding.Unicode.GetString(br) 'セル内の改行として使用する.

            Try
                Me.dfSavefile.Filter = "CSVファイル (*.csv)|*.csv"
                Me.dfSavefile.FileName = Me.psSResultFile
                ' Cancelling the dialog skips the export. dt then stays Nothing, and Close in
                ' Finally throws and is swallowed.
                If Me.dfSavefile.ShowDialog() = DialogResult.OK Then
                    tp = CType(tabResult.SelectedTab, QueryResultTab)
                    dt = New StreamWriter(Me.dfSavefile.FileName, False, System.Text.Encoding.GetEncoding(932))
                    'カラムの処理
                    '\-----------------------------------------------------------------------/
                    With tp.ResultGrid.DataSource
                        For j = 0 To .Columns.Count - 1
                            If j <> 0 Then
                                dt.Write(",")
                            End If
                            ' Every header is quoted, with embedded quotes doubled. Header j is
                            ' taken from TableStyles(0), so the style's column order must match
                            ' the table's.
                            dt.Write("""" _
                             & tp.ResultGrid.TableStyles.Item(0). _
                             GridColumnStyles.Item(j).HeaderText.Replace("""", """""").Replace(System.Environment.NewLine, breturn) _
                             & """")
                        Next

                        dt.Write(System.Environment.NewLine)

                        'データの処理
                        '\-----------------------------------------------------------------------/
                        For i = 0 To .rows.count - 1
                            For j = 0 To .Columns.Count - 1
                                If j <> 0 Then
                                    dt.Write(",")
                                End If
                                ' NULL cells are written as Program.NullText, inside quotes like
                                ' any other value.
                                If Convert.IsDBNull(.Rows(i).Item(j)) Then
                                    'NULLの時は既定の文字列を入れておく.
                                    sbuf = Program.NullText
                                Else
                                    sbuf = CStr(.Rows(i).Item(j))
                                End If
                                ' For example, the value He said "hi" is written as "He said
                                ' ""hi""".
                                dt.Write("""" _
                                 & sbuf.Replace("""", """""").Replace(System.Environment.NewLine, breturn) _
                                 & """")
                            Next
                            dt.Write(System.Environment.NewLine)
                        Next
                    End With
                    ' Remembered only after every row was written.
                    Me.psSResultFile = Me.dfSavefile.FileName
                End If
            Catch exp As IOException
                MessageBox.Show(exp.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch exp As ObjectDisposedException
                MessageBox.Show(exp.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch exp As Exception
                MessageBox.Show(exp.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Try
                    dt.Close()
                Catch exp As Exception
                End Try
                dt = Nothing
                tp = Nothing
            End Try

        End Sub


        '\***********************************************************************/
        '\* 名称    : mnuOpenfile_Click().
        '\* 機能    : ファイルを開くメニュー.
        '\***********************************************************************/
        Private Sub mnuOpenfile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            OpenTextFile()
        End Sub


        '\***********************************************************************/
        '\* 名称    : OpenTextFile().
        '\* 機能    : テキストファイルを開く処理.
        '\***********************************************************************/
        Private Sub OpenTextFile()
            Try
                If Me.dfExecfile.ShowDialog() = DialogResult.OK Then
                    Dim sexecfile As String = Me.dfExecfile.FileName
                    ' Replaces the editor contents as plain text. The opened path is not stored in
                    ' psSSQLFile.
                    Me.rtfSQL.LoadFile(sexecfile, RichTextBoxStreamType.PlainText)
                End If
            Catch exp As IOException
                MessageBox.Show(exp.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch exp As Exception
                MessageBox.Show(exp.ToString(), "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


        '\***********************************************************************/
        '\* 名称    : EnableControls()
        '\* 機能    : ライセンスに応じてコントロールの有効/無効を切り替える.
        '\***********************************************************************/
        Private Sub EnableControls()
            ' One check decides the state of all four file menu items, the three toolbar buttons
            ' and variable editing together. OnEnterDataGrid reads the AllowEdit value set here.
            If Program.CheckLicense() Then
                Me.mnuOpenfile.Enabled = True
                Me.mnuSavefile.Enabled = True
                Me.mnuSaveas.Enabled = True
                Me.mnuSaveto.Enabled = True
                Me.tbrOpen.Enabled = True
                Me.tbrSave.Enabled = True
                Me.tbrSaveResult.Enabled = True
                Me.pTable.DefaultView.AllowEdit = True
            Else
                Me.mnuOpenfile.Enabled = False
                Me.mnuSavefile.Enabled = False
                Me.mnuSaveas.Enabled = False
                Me.mnuSaveto.Enabled = False
                Me.tbrOpen.Enabled = False
                Me.tbrSave.Enabled = False
                Me.tbrSaveResult.Enabled = False
                Me.pTable.DefaultView.AllowEdit = False
            End If
        End Sub
        '\***********************************************************************/
        '\* 名称    : mnuExplain_Click().
        '\* 機能    : Explainの実行を行う.
        '\***********************************************************************/
        Private Sub mnuExplain_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Explains into the current tab without creating a new one.
            Me.Explain(CType(Me.tabResult.SelectedTab, QueryResultTab), False)
        End Sub


        '\***********************************************************************/
        '\* 名称    : Explain().
        '\* 機能    : Explainを行うモジュール.
        '\***********************************************************************/
        Private Overloads Sub Explain(ByVal resultTab As QueryResultTab, Optional ByVal isNewCreate As Boolean = False)
            ' Runs "explain " followed by the editor text through RunCommand, with host variables
            ' on and history logging off. Only after a 0 result does this method fit the first
            ' column and record the original text as both Tag and history entry.
            Me.rtfSQL.Select()
            Try
                Dim sqlText As String = Me.rtfSQL.Text
                Dim explainSql As String
                explainSql = "explain " & sqlText
                ' RunCommand handles its own errors, so the catch blocks here mostly see failures
                ' from the column fitting and logging steps.
                If Me.RunCommand(resultTab, explainSql, isNewCreate, True, False) = 0 Then
                    ' Widens the first plan column to its widest cell text.
                    resultTab.ResultGrid.TableStyles.Item(0).GridColumnStyles.Item(0).Width = Me.GetColumnWidthBestFit(resultTab, 0)
                    ' The tab's Tag stores the SQL without the explain prefix, so switching back
                    ' shows the user's original statement.
                    resultTab.Tag = sqlText

                    '-- 実行履歴に追加する.
                    resultTab.InsertSqlLog(sqlText)
                End If
            Catch err As Npgsql.NpgsqlException
                Dim errcode As String = ""
                Dim errmsg As String = err.Message
                Dim pgerr As PostgresException = TryCast(err, PostgresException)
                If pgerr IsNot Nothing Then
                    errcode = "-" & pgerr.SqlState
                    errmsg = pgerr.MessageText
                End If
                ' Errors are formatted the same way as in RunCommand, but without the hint line.
                MessageBox.Show("PGSQL" & errcode & " : " & errmsg, "Database Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Catch e As Exception
                MessageBox.Show(e.ToString())
                ' Also writes the error text to the console.
                Console.WriteLine(e.ToString())
            End Try
        End Sub


        '\***********************************************************************/
        '\* 名称    : mnuExplainNewexecute_Click()
        '\* 機能    : 新しいシートに実行計画を表示するモジュール.
        '\***********************************************************************/
        Private Sub mnuExplainNewexecute_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Same flow as ExecuteNewCommand. The page joins tabResult only when RunCommand gets
            ' columns back.
            Dim TabPageNew As QueryResultTab = New QueryResultTab()
            Try
                TabPageNew.Text = "Result" & Me.tabResult.TabPages.Count
                Me.Explain(TabPageNew, True)
            Catch ex As Exception
                MessageBox.Show(ex.ToString(), "エラー")
            End Try
        End Sub


        '\***********************************************************************/
        '\* 名称    : OnChangeValueGrid().
        '\* 機能    : 変数の値が変更された時に発生するイベントに対するイベントハンドラ.
        '\*         : pbVariableChangedにtrueを設定する.
        '\***********************************************************************/
        Private Sub OnChangeValueGrid(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
            ' Fires for every column change in pTable, whichever row it affects.
            Me.pbVariableChanged = True
        End Sub


        '\***********************************************************************/
        '\* 名称    : OnEnterDataGrid().
        '\* 機能    : dgVariableにfocusが入った時に発生するイベントに対するイベントハンドラ.
        '\*         : 入力をうけつけない場合は警告メッセージを表示する.
        '\***********************************************************************/
        Private Sub OnEnterDataGrid(ByVal sender As Object, ByVal e As System.EventArgs)
            ' AllowEdit is set by EnableControls, so this dialog appears only while the license
            ' check fails.
            If Not Me.pTable.DefaultView.AllowEdit Then
                ' Both byte arrays are turned into text with Encoding.Unicode (UTF-16) at the time
                ' of display.
                MessageBox.Show(Encoding.Unicode.GetString(Me.pbyRestrictMessage), Encoding.Unicode.GetString(Me.pbyRestrictCaption), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            End If
        End Sub


        '\***********************************************************************/
        '\* 名称    : GetColumnWidthBestFit().
        '\* 機能    : 最適なカラムピクセル幅を取得する.
        '\* 作成日  : 2006.9.20
        '\***********************************************************************/
        Private Function GetColumnWidthBestFit(ByVal resultTab As QueryResultTab, ByVal colnum As Integer) As Integer
            ' Returns the widest measured cell text in the column plus the width of one space,
            ' each rounded up. For example, a widest cell of 143.2 pixels and a space of 3.6 give
            ' 144 + 4 = 148.
            Dim x As Integer

            With resultTab.ResultGrid
                Dim maxsize As Integer = 0
                Dim g As Graphics = .CreateGraphics()
                Dim s As SizeF = g.MeasureString(" ", .Font)
                Dim numMargin As Integer
                Dim numPix As Integer
                Dim strval As String
                Dim numRows As Integer

                ' The width of one space, rounded up, serves as padding.
                numMargin = Convert.ToInt32(System.Math.Ceiling(s.Width))
                numRows = .DataSource.Rows.Count
                '・データ一覧より一番大きな幅を計算する.
                For x = 0 To numRows - 1 Step 1
                    ' DBNull cells turn into "" through ToString and add no width.
                    strval = .DataSource.Rows(x)(colnum).ToString()
                    s = g.MeasureString(strval, .Font)
                    numPix = Convert.ToInt32(System.Math.Ceiling(s.Width))
                    If maxsize < numPix Then
                        maxsize = numPix
                    End If
                Next
                ' The Graphics object is released before returning.
                g.Dispose()
                Return maxsize + numMargin

            End With

        End Function


        Private Sub mnuPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            PasteText()
        End Sub


        '\***********************************************************************/
        '\* 名称    : PasteText().
        '\* 機能    : 貼り付けを行う.
        '\***********************************************************************/
        Private Sub PasteText()
            Dim box As RichTextBox
            Dim cf As DataFormats.Format
            Dim obj As Object
            ' Decisions use the name of the active control's base class, one level up. For
            ' example, a DataGridTextBox reports "TextBox", and a plain TextBox or RichTextBox
            ' reports "TextBoxBase".
            Dim activeName As String = Me.ActiveControl.GetType().BaseType.Name

            If activeName = "RichTextBox" OrElse activeName = "RichTextBoxEx" Then
                box = CType(Me.ActiveControl, System.Windows.Forms.RichTextBox)
                ' Derived rich text boxes paste only the Unicode text format, so no rich
                ' formatting comes in.
                cf = DataFormats.GetFormat(DataFormats.UnicodeText)
                box.Paste(cf)
                box = Nothing
            ElseIf activeName = "DataGridTextBox" OrElse activeName = "TextBox" OrElse activeName = "TextBoxBase" Then
                obj = Me.ActiveControl
                ' Other text boxes paste through a late-bound call.
                obj.Paste()
                obj = Nothing
            End If
        End Sub


        Private Sub mnuCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.CopyText()
        End Sub


        '\***********************************************************************/
        '\* 名称    : CopyText().
        '\* 機能    : クリップボードにコピーを行う.
        '\***********************************************************************/
        Private Sub CopyText()
            Dim obj As Object
            Dim activeName As String = Me.ActiveControl.GetType().BaseType.Name
            ' A late-bound Copy runs only for the listed base type names, and any other focused
            ' control is ignored.
            If activeName = "RichTextBox" OrElse activeName = "DataGridTextBox" OrElse activeName = "RichTextBoxEx" OrElse activeName = "TextBox" OrElse activeName = "TextBoxBase" Then
                obj = Me.ActiveControl
                obj.Copy()
            End If
        End Sub


        Private Sub mnuCut_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.CutText()
        End Sub


        Private Sub CutText()
            Dim obj As Object
            Dim activeName As String = Me.ActiveControl.GetType().BaseType.Name
            ' Same type filter as CopyText, with a late-bound Cut.
            If activeName = "RichTextBox" OrElse activeName = "DataGridTextBox" OrElse activeName = "RichTextBoxEx" OrElse activeName = "TextBox" OrElse activeName = "TextBoxBase" Then
                obj = Me.ActiveControl
                obj.Cut()
            End If
        End Sub


        '\*********************************************************************************************/
        '\* 名称    : OnPopupcmnuText().
        '\* 機能    : 編集メニュー表示時のイベントハンドラ.
        Private Sub OnPopupcmnuText(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim strTag As String
            ' A control without its own Tag falls back to its parent's Tag. In VB a Tag of "" also
            ' equals Nothing, so it falls back as well.
            strTag = CType(Me.ActiveControl.Tag, String)
            If strTag = Nothing Then
                strTag = CType(Me.ActiveControl.Parent.Tag, String)
            End If

            ' Paste, cut, undo and redo are enabled by the owning area's Tag. The SQL editor
            ' enables all four, the variable grid enables only paste and cut, and the result grid
            ' or anything else enables none.
            Select Case strTag
                Case "txtSQL"
                    Me.mnuPaste.Enabled = True
                    Me.mnuCut.Enabled = True
                    Me.mnuUndo.Enabled = True
                    Me.mnuRedo.Enabled = True
                Case "dgVariable"
                    Me.mnuUndo.Enabled = False
                    Me.mnuRedo.Enabled = False
                    Me.mnuPaste.Enabled = True
                    Me.mnuCut.Enabled = True
                Case "dgResult"
                    Me.mnuPaste.Enabled = False
                    Me.mnuCut.Enabled = False
                    Me.mnuUndo.Enabled = False
                    Me.mnuRedo.Enabled = False
                Case Else
                    Me.mnuPaste.Enabled = False
                    Me.mnuCut.Enabled = False
                    Me.mnuUndo.Enabled = False
                    Me.mnuRedo.Enabled = False
            End Select

            ' Select all and Copy depend on the control's base type name instead of its Tag,
            ' matching the names that CopyText accepts.
            Select Case Me.ActiveControl.GetType().BaseType.Name
                Case "DataGridTextBox", "RichTextBox", "RichTextBoxEx", "TextBox", "TextBoxBase"
                    Me.mnuSelectall.Enabled = True
                    Me.mnuCopy.Enabled = True
                Case Else
                    Me.mnuSelectall.Enabled = False
                    Me.mnuCopy.Enabled = False
            End Select


        End Sub


        Private Sub mnuUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.UndoText()
        End Sub


        Private Sub UndoText()
            Dim txt As Object = Me.ActiveControl
            ' A late-bound Undo for the listed text types.
            Select Case Me.ActiveControl.GetType().BaseType.Name
                Case "RichTextBox", "RichTextBoxEx", "DataGridTextBox", "TextBox", "TextBoxBase"
                    txt.Undo()
            End Select
            txt = Nothing
        End Sub


        Private Sub mnuSelectall_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim obj As Object = Me.ActiveControl
            ' Late-bound, with no type check here. OnPopupcmnuText enables this item only for the
            ' text box types it lists.
            With obj
                .SelectionStart = 0
                .SelectionLength = .TextLength
            End With
            obj = Nothing
        End Sub


        Private Sub mnuRedo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.RedoText()
        End Sub


        Private Sub RedoText()
            Dim obj As Object = Me.ActiveControl
            ' Redo is called only on RichTextBox-derived controls, because TextBoxBase has no Redo
            ' method.
            Select Case Me.ActiveControl.GetType().BaseType.Name
                Case "RichTextBox", "RichTextBoxEx"
                    obj.Redo()
            End Select
            obj = Nothing
        End Sub


        '\***********************************************************************/
        '\* 名称    : evtTabResult_ControlRemoved().
        '\* 機能    : タブページが削除された時に起動する.
        '\*         : 削除フラグを設定する.
        '\***********************************************************************/
        Private Sub evtTabResult_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
            ' The flag is read and cleared by the next OnChangeSelectedTab call.
            Me.pbTabRemoved = True
        End Sub


        '\***********************************************************************/
        '\* 名称    : OnChangeSelectedTab().
        '\* 機能    : タブの選択が変更された後に発生する.
        '\*         : 直前のタブにSQLを保存し、
        '\*         : 選択されたタブのSQLを表示する.
        '\***********************************************************************/
        Private Sub OnChangeSelectedTab(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Swaps the editor text on a tab change: the text goes into the previous tab's Tag,
            ' then the newly selected tab's Tag is loaded. While RunCommand is running, only the
            ' bookkeeping at the end is done.
            If Me.pbTab_Selected_Suppressed = False Then
                Dim sel As QueryResultTab = CType(sender.SelectedTab, QueryResultTab)
                ' After a removal, the old index may now point at a different tab. For example, if
                ' tab 0 is deleted while selected, index 0 becomes the former tab 1, and without
                ' pbTabRemoved that tab's Tag would be overwritten with the deleted tab's SQL.
                If sender.TabPages.Count > Me.pnPre_Selected_index And Not Me.pbTabRemoved Then
                    '-- 直前に選択されていたタブにSQLを設定する.
                    '\-----------------------------------------------------------------------/
                    Dim pre As QueryResultTab = CType(sender.TabPages.Item(Me.pnPre_Selected_index), QueryResultTab)
                    pre.Tag = Me.rtfSQL.Text
                End If

                '\-----------------------------------------------------------------------/
                Me.rtfSQL.Text = CType(sel.Tag, String)

            End If
            ' Cleared on every call, so a removal affects only the very next selection change.
            Me.pbTabRemoved = False

            ' Updated even while suppressed, so after RunCommand adds a tab the next switch saves
            ' the editor text into that new tab.
            Me.pnPre_Selected_index = sender.SelectedIndex
        End Sub


        Private Sub mnuHelpHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Opens help with the "sql" key, using this form as owner.
            Program.ShowHelp(Me, "sql")
        End Sub


    End Class
End Namespace
