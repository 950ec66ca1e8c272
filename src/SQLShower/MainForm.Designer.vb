Namespace SQLShower
    Partial Class MainForm
        Inherits System.Windows.Forms.Form

        'Windows フォーム デザイナで必要です。
        Private components As System.ComponentModel.IContainer

        Private mnuSaveto As System.Windows.Forms.MenuItem
        Private mnuBeginTrans As System.Windows.Forms.MenuItem
        Private mnuHelpabout As System.Windows.Forms.MenuItem
        Private mnuFile As System.Windows.Forms.MenuItem
        Private tbrSeparator2 As System.Windows.Forms.ToolBarButton
        Private tbrSeparator3 As System.Windows.Forms.ToolBarButton
        Private tbrOpen As System.Windows.Forms.ToolBarButton
        Private mnuRedo As System.Windows.Forms.MenuItem
        Private tbrCut As System.Windows.Forms.ToolBarButton
        Private mnuSavefile As System.Windows.Forms.MenuItem
        Private pnlSQL As System.Windows.Forms.Panel
        Private splSQL As System.Windows.Forms.Splitter
        Private mnuSeparatorExplain As System.Windows.Forms.MenuItem
        Private mnuSeparatorEdit1 As System.Windows.Forms.MenuItem
        Private mnuSeparatorEdit2 As System.Windows.Forms.MenuItem
        Private mnuCommit As System.Windows.Forms.MenuItem
        Private rtfSQL As App.Controls.ExtendedRichTextBox
        Private dgVariable As System.Windows.Forms.DataGrid
        Private cmnuSheet As System.Windows.Forms.ContextMenu
        Private tbrCopy As System.Windows.Forms.ToolBarButton
        Private mnuHelp As System.Windows.Forms.MenuItem
        Private mnuNewexecute As System.Windows.Forms.MenuItem
        Private mnuSession As System.Windows.Forms.MenuItem
        Private mnuSaveas As System.Windows.Forms.MenuItem
        Private ilstTbar As System.Windows.Forms.ImageList
        Private mnuSeparatorFile2 As System.Windows.Forms.MenuItem
        Private mnuSelectall As System.Windows.Forms.MenuItem
        Private mnuRollback As System.Windows.Forms.MenuItem
        Private tbrSave As System.Windows.Forms.ToolBarButton
        Private mnuExec As System.Windows.Forms.MenuItem
        Private mnuMain As System.Windows.Forms.MainMenu
        Private mnuPaste As System.Windows.Forms.MenuItem
        Private mnuSheet As System.Windows.Forms.MenuItem
        Private mnuNewsession As System.Windows.Forms.MenuItem
        Private mnuExplainNewexecute As System.Windows.Forms.MenuItem
        Private tabResult As System.Windows.Forms.TabControl
        Private tbrSaveResult As System.Windows.Forms.ToolBarButton
        Private mnuUndo As System.Windows.Forms.MenuItem
        Private sbarMain As System.Windows.Forms.StatusBar
        Private splBind As System.Windows.Forms.Splitter
        Private tbrRedo As System.Windows.Forms.ToolBarButton
        Private tbrUndo As System.Windows.Forms.ToolBarButton
        Private mnuSeparatorHelp As System.Windows.Forms.MenuItem
        Private tbrNewexecute As System.Windows.Forms.ToolBarButton
        Private dfExecfile As System.Windows.Forms.OpenFileDialog
        Private sbpUserName As System.Windows.Forms.StatusBarPanel
        Private tbarMain As System.Windows.Forms.ToolBar
        Private dfSavefile As System.Windows.Forms.SaveFileDialog
        Private tbrExecute As System.Windows.Forms.ToolBarButton
        Private mnuSeparatorFile1 As System.Windows.Forms.MenuItem
        Private sbpMessage As System.Windows.Forms.StatusBarPanel
        Private mnuExplain As System.Windows.Forms.MenuItem
        Private tbrPaste As System.Windows.Forms.ToolBarButton
        Private mnuExit As System.Windows.Forms.MenuItem
        Private tbrSeparator1 As System.Windows.Forms.ToolBarButton
        Private mnuHelpHelp As System.Windows.Forms.MenuItem
        Private mnuCut As System.Windows.Forms.MenuItem
        Private mnuOpenfile As System.Windows.Forms.MenuItem
        Private mnuEdit As System.Windows.Forms.MenuItem
        Private sbpStatus3 As System.Windows.Forms.StatusBarPanel
        Private mnuCopy As System.Windows.Forms.MenuItem

        'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
        'Windows フォーム デザイナを使用して変更できます。  
        'コード エディタを使って変更しないでください。
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
            Me.mnuCopy = New System.Windows.Forms.MenuItem
            Me.sbpStatus3 = New System.Windows.Forms.StatusBarPanel
            Me.mnuEdit = New System.Windows.Forms.MenuItem
            Me.mnuOpenfile = New System.Windows.Forms.MenuItem
            Me.mnuCut = New System.Windows.Forms.MenuItem
            Me.mnuHelpHelp = New System.Windows.Forms.MenuItem
            Me.tbrSeparator1 = New System.Windows.Forms.ToolBarButton
            Me.mnuExit = New System.Windows.Forms.MenuItem
            Me.tbrPaste = New System.Windows.Forms.ToolBarButton
            Me.mnuExplain = New System.Windows.Forms.MenuItem
            Me.sbpMessage = New System.Windows.Forms.StatusBarPanel
            Me.mnuSeparatorFile1 = New System.Windows.Forms.MenuItem
            Me.tbrExecute = New System.Windows.Forms.ToolBarButton
            Me.dfSavefile = New System.Windows.Forms.SaveFileDialog
            Me.tbarMain = New System.Windows.Forms.ToolBar
            Me.sbpUserName = New System.Windows.Forms.StatusBarPanel
            Me.dfExecfile = New System.Windows.Forms.OpenFileDialog
            Me.tbrNewexecute = New System.Windows.Forms.ToolBarButton
            Me.mnuSeparatorHelp = New System.Windows.Forms.MenuItem
            Me.tbrUndo = New System.Windows.Forms.ToolBarButton
            Me.tbrRedo = New System.Windows.Forms.ToolBarButton
            Me.splBind = New System.Windows.Forms.Splitter
            Me.sbarMain = New System.Windows.Forms.StatusBar
            Me.mnuUndo = New System.Windows.Forms.MenuItem
            Me.tbrSaveResult = New System.Windows.Forms.ToolBarButton
            Me.tabResult = New System.Windows.Forms.TabControl
            Me.mnuExplainNewexecute = New System.Windows.Forms.MenuItem
            Me.mnuNewsession = New System.Windows.Forms.MenuItem
            Me.mnuSheet = New System.Windows.Forms.MenuItem
            Me.mnuPaste = New System.Windows.Forms.MenuItem
            Me.mnuMain = New System.Windows.Forms.MainMenu
            Me.mnuExec = New System.Windows.Forms.MenuItem
            Me.tbrSave = New System.Windows.Forms.ToolBarButton
            Me.mnuRollback = New System.Windows.Forms.MenuItem
            Me.mnuSelectall = New System.Windows.Forms.MenuItem
            Me.mnuSeparatorFile2 = New System.Windows.Forms.MenuItem
            Me.ilstTbar = New System.Windows.Forms.ImageList(Me.components)
            Me.mnuSaveas = New System.Windows.Forms.MenuItem
            Me.mnuSession = New System.Windows.Forms.MenuItem
            Me.mnuNewexecute = New System.Windows.Forms.MenuItem
            Me.mnuHelp = New System.Windows.Forms.MenuItem
            Me.tbrCopy = New System.Windows.Forms.ToolBarButton
            Me.cmnuSheet = New System.Windows.Forms.ContextMenu
            Me.dgVariable = New System.Windows.Forms.DataGrid
            Me.rtfSQL = New App.Controls.ExtendedRichTextBox
            Me.mnuCommit = New System.Windows.Forms.MenuItem
            Me.mnuSeparatorEdit2 = New System.Windows.Forms.MenuItem
            Me.mnuSeparatorEdit1 = New System.Windows.Forms.MenuItem
            Me.mnuSeparatorExplain = New System.Windows.Forms.MenuItem
            Me.splSQL = New System.Windows.Forms.Splitter
            Me.pnlSQL = New System.Windows.Forms.Panel
            Me.mnuSavefile = New System.Windows.Forms.MenuItem
            Me.tbrCut = New System.Windows.Forms.ToolBarButton
            Me.mnuRedo = New System.Windows.Forms.MenuItem
            Me.tbrOpen = New System.Windows.Forms.ToolBarButton
            Me.tbrSeparator3 = New System.Windows.Forms.ToolBarButton
            Me.tbrSeparator2 = New System.Windows.Forms.ToolBarButton
            Me.mnuFile = New System.Windows.Forms.MenuItem
            Me.mnuHelpabout = New System.Windows.Forms.MenuItem
            Me.mnuBeginTrans = New System.Windows.Forms.MenuItem
            Me.mnuSaveto = New System.Windows.Forms.MenuItem
            CType(Me.sbpStatus3, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.sbpMessage, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.sbpUserName, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dgVariable, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.pnlSQL.SuspendLayout()
            Me.SuspendLayout()
            '
            'mnuCopy
            '
            Me.mnuCopy.Index = 4
            Me.mnuCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
            Me.mnuCopy.Text = "コピー(&C)"
            AddHandler Me.mnuCopy.Click, AddressOf Me.mnuCopy_Click
            '
            'sbpStatus3
            '
            Me.sbpStatus3.MinWidth = 16
            Me.sbpStatus3.Width = 22
            '
            'mnuEdit
            '
            Me.mnuEdit.Index = 1
            Me.mnuEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUndo, Me.mnuRedo, Me.mnuSeparatorEdit1, Me.mnuCut, Me.mnuCopy, Me.mnuPaste, Me.mnuSeparatorEdit2, Me.mnuSelectall})
            Me.mnuEdit.Text = "編集(&E)"
            AddHandler Me.mnuEdit.Popup, AddressOf Me.OnPopupcmnuText
            '
            'mnuOpenfile
            '
            Me.mnuOpenfile.Index = 0
            Me.mnuOpenfile.Shortcut = System.Windows.Forms.Shortcut.CtrlO
            Me.mnuOpenfile.Text = "開く(&O)"
            AddHandler Me.mnuOpenfile.Click, AddressOf Me.mnuOpenfile_Click
            '
            'mnuCut
            '
            Me.mnuCut.Index = 3
            Me.mnuCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
            Me.mnuCut.Text = "切り取り(&T)"
            AddHandler Me.mnuCut.Click, AddressOf Me.mnuCut_Click
            '
            'mnuHelpHelp
            '
            Me.mnuHelpHelp.Index = 0
            Me.mnuHelpHelp.Shortcut = System.Windows.Forms.Shortcut.F1
            Me.mnuHelpHelp.Text = "ヘルプ(&H)"
            AddHandler Me.mnuHelpHelp.Click, AddressOf Me.mnuHelpHelp_Click
            '
            'tbrSeparator1
            '
            Me.tbrSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
            '
            'mnuExit
            '
            Me.mnuExit.Index = 6
            Me.mnuExit.Text = "終了(&X)"
            AddHandler Me.mnuExit.Click, AddressOf Me.mnuExit_Click
            '
            'tbrPaste
            '
            Me.tbrPaste.ImageIndex = 7
            Me.tbrPaste.Tag = "EditPaste"
            Me.tbrPaste.ToolTipText = "貼り付け"
            '
            'mnuExplain
            '
            Me.mnuExplain.Index = 6
            Me.mnuExplain.Shortcut = System.Windows.Forms.Shortcut.CtrlP
            Me.mnuExplain.Text = "実行計画(&P)"
            AddHandler Me.mnuExplain.Click, AddressOf Me.mnuExplain_Click
            '
            'sbpMessage
            '
            Me.sbpMessage.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
            Me.sbpMessage.MinWidth = 30
            Me.sbpMessage.Width = 652
            '
            'mnuSeparatorFile1
            '
            Me.mnuSeparatorFile1.Index = 1
            Me.mnuSeparatorFile1.Text = "-"
            '
            'tbrExecute
            '
            Me.tbrExecute.ImageIndex = 2
            Me.tbrExecute.Tag = "ExecuteExecute"
            Me.tbrExecute.ToolTipText = "実行"
            '
            'tbarMain
            '
            Me.tbarMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
            Me.tbarMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbrOpen, Me.tbrSave, Me.tbrSaveResult, Me.tbrSeparator1, Me.tbrCut, Me.tbrCopy, Me.tbrPaste, Me.tbrSeparator2, Me.tbrUndo, Me.tbrRedo, Me.tbrSeparator3, Me.tbrExecute, Me.tbrNewexecute})
            Me.tbarMain.DropDownArrows = True
            Me.tbarMain.ImageList = Me.ilstTbar
            Me.tbarMain.Location = New System.Drawing.Point(0, 0)
            Me.tbarMain.Name = "tbarMain"
            Me.tbarMain.ShowToolTips = True
            Me.tbarMain.Size = New System.Drawing.Size(720, 28)
            Me.tbarMain.TabIndex = 2
            Me.tbarMain.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
            AddHandler Me.tbarMain.ButtonClick, AddressOf Me.tbrMain_ButtonClick
            '
            'sbpUserName
            '
            Me.sbpUserName.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
            Me.sbpUserName.MinWidth = 30
            Me.sbpUserName.Width = 30
            '
            'dfExecfile
            '
            Me.dfExecfile.Filter = "SQL文 (*.sql)|*.sql"
            '
            'tbrNewexecute
            '
            Me.tbrNewexecute.ImageIndex = 1
            Me.tbrNewexecute.Tag = "ExecuteNewexecute"
            Me.tbrNewexecute.ToolTipText = "新しいシートに実行"
            '
            'mnuSeparatorHelp
            '
            Me.mnuSeparatorHelp.Index = 1
            Me.mnuSeparatorHelp.Text = "-"
            '
            'tbrUndo
            '
            Me.tbrUndo.ImageIndex = 8
            Me.tbrUndo.Tag = "EditUndo"
            Me.tbrUndo.ToolTipText = "元に戻す"
            '
            'tbrRedo
            '
            Me.tbrRedo.ImageIndex = 9
            Me.tbrRedo.Tag = "EditRedo"
            Me.tbrRedo.ToolTipText = "やり直し"
            '
            'splBind
            '
            Me.splBind.Dock = System.Windows.Forms.DockStyle.Right
            Me.splBind.Location = New System.Drawing.Point(530, 0)
            Me.splBind.MinSize = 0
            Me.splBind.Name = "splBind"
            Me.splBind.Size = New System.Drawing.Size(3, 84)
            Me.splBind.TabIndex = 6
            Me.splBind.TabStop = False
            '
            'sbarMain
            '
            Me.sbarMain.Location = New System.Drawing.Point(0, 351)
            Me.sbarMain.Name = "sbarMain"
            Me.sbarMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpMessage, Me.sbpUserName, Me.sbpStatus3})
            Me.sbarMain.ShowPanels = True
            Me.sbarMain.Size = New System.Drawing.Size(720, 22)
            Me.sbarMain.TabIndex = 1
            '
            'mnuUndo
            '
            Me.mnuUndo.Index = 0
            Me.mnuUndo.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
            Me.mnuUndo.Text = "元に戻す(&U)"
            AddHandler Me.mnuUndo.Click, AddressOf Me.mnuUndo_Click
            '
            'tbrSaveResult
            '
            Me.tbrSaveResult.ImageIndex = 4
            Me.tbrSaveResult.Tag = "FileSavetable"
            Me.tbrSaveResult.ToolTipText = "結果を保存"
            '
            'tabResult
            '
            Me.tabResult.Alignment = System.Windows.Forms.TabAlignment.Bottom
            Me.tabResult.Dock = System.Windows.Forms.DockStyle.Fill
            Me.tabResult.Location = New System.Drawing.Point(0, 115)
            Me.tabResult.Name = "tabResult"
            Me.tabResult.SelectedIndex = 0
            Me.tabResult.Size = New System.Drawing.Size(720, 236)
            Me.tabResult.TabIndex = 9
            AddHandler Me.tabResult.MouseDown, AddressOf Me.OnMouseDownTabPage
            AddHandler Me.tabResult.SelectedIndexChanged, AddressOf Me.OnChangeSelectedTab
            '
            'mnuExplainNewexecute
            '
            Me.mnuExplainNewexecute.Index = 7
            Me.mnuExplainNewexecute.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftP
            Me.mnuExplainNewexecute.Text = "新しいシートに実行計画(&L)"
            AddHandler Me.mnuExplainNewexecute.Click, AddressOf Me.mnuExplainNewexecute_Click
            '
            'mnuNewsession
            '
            Me.mnuNewsession.Index = 0
            Me.mnuNewsession.Shortcut = System.Windows.Forms.Shortcut.CtrlN
            Me.mnuNewsession.Text = "新しいセッション(&S)..."
            '
            'mnuSheet
            '
            Me.mnuSheet.Index = 2
            Me.mnuSheet.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuExec, Me.mnuBeginTrans, Me.mnuCommit, Me.mnuRollback, Me.mnuNewexecute, Me.mnuSeparatorExplain, Me.mnuExplain, Me.mnuExplainNewexecute})
            Me.mnuSheet.MergeOrder = 4
            Me.mnuSheet.Text = "実行(&X)"
            '
            'mnuPaste
            '
            Me.mnuPaste.Index = 5
            Me.mnuPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
            Me.mnuPaste.Text = "貼り付け(&P)"
            AddHandler Me.mnuPaste.Click, AddressOf Me.mnuPaste_Click
            '
            'mnuMain
            '
            Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuEdit, Me.mnuSheet, Me.mnuSession, Me.mnuHelp})
            '
            'mnuExec
            '
            Me.mnuExec.Index = 0
            Me.mnuExec.Shortcut = System.Windows.Forms.Shortcut.F5
            Me.mnuExec.Text = "実行(&X)"
            AddHandler Me.mnuExec.Click, AddressOf Me.mnuExec_Click
            '
            'tbrSave
            '
            Me.tbrSave.ImageIndex = 0
            Me.tbrSave.Tag = "FileSave"
            Me.tbrSave.ToolTipText = "上書き保存"
            '
            'mnuRollback
            '
            Me.mnuRollback.Index = 3
            Me.mnuRollback.Text = "&Rollback"
            Me.mnuRollback.Visible = False
            '
            'mnuSelectall
            '
            Me.mnuSelectall.Index = 7
            Me.mnuSelectall.Shortcut = System.Windows.Forms.Shortcut.CtrlA
            Me.mnuSelectall.Text = "すべて選択(&A)"
            AddHandler Me.mnuSelectall.Click, AddressOf Me.mnuSelectall_Click
            '
            'mnuSeparatorFile2
            '
            Me.mnuSeparatorFile2.Index = 5
            Me.mnuSeparatorFile2.Text = "-"
            '
            'ilstTbar
            '
            Me.ilstTbar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
            Me.ilstTbar.ImageSize = New System.Drawing.Size(16, 16)
            Me.ilstTbar.ImageStream = CType(resources.GetObject("ilstTbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.ilstTbar.TransparentColor = System.Drawing.Color.Transparent
            '
            'mnuSaveas
            '
            Me.mnuSaveas.Index = 3
            Me.mnuSaveas.Text = "名前をつけて保存(&A)..."
            AddHandler Me.mnuSaveas.Click, AddressOf Me.mnuSaveasfile_Click
            '
            'mnuSession
            '
            Me.mnuSession.Index = 3
            Me.mnuSession.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNewsession})
            Me.mnuSession.Text = "セッション(&S)"
            Me.mnuSession.Visible = False
            '
            'mnuNewexecute
            '
            Me.mnuNewexecute.Index = 4
            Me.mnuNewexecute.Shortcut = System.Windows.Forms.Shortcut.ShiftF5
            Me.mnuNewexecute.Text = "新しいシートに実行(&N)"
            AddHandler Me.mnuNewexecute.Click, AddressOf Me.mnuNewexecute_Click
            '
            'mnuHelp
            '
            Me.mnuHelp.Index = 4
            Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHelpHelp, Me.mnuSeparatorHelp, Me.mnuHelpabout})
            Me.mnuHelp.Text = "ヘルプ(&H)"
            '
            'tbrCopy
            '
            Me.tbrCopy.ImageIndex = 6
            Me.tbrCopy.Tag = "EditCopy"
            Me.tbrCopy.ToolTipText = "コピー"
            '
            'cmnuSheet
            '
            AddHandler Me.cmnuSheet.Popup, AddressOf Me.OnPopup
            '
            'dgVariable
            '
            Me.dgVariable.CaptionForeColor = System.Drawing.SystemColors.ActiveCaptionText
            Me.dgVariable.CaptionVisible = False
            Me.dgVariable.DataMember = ""
            Me.dgVariable.Dock = System.Windows.Forms.DockStyle.Right
            Me.dgVariable.HeaderForeColor = System.Drawing.SystemColors.ControlText
            Me.dgVariable.Location = New System.Drawing.Point(533, 0)
            Me.dgVariable.Name = "dgVariable"
            Me.dgVariable.RowHeaderWidth = 17
            Me.dgVariable.Size = New System.Drawing.Size(187, 84)
            Me.dgVariable.TabIndex = 5
            Me.dgVariable.Tag = "dgVariable"
            AddHandler Me.dgVariable.Enter, AddressOf Me.OnEnterDataGrid
            '
            'rtfSQL
            '
            Me.rtfSQL.AcceptsTab = True
            Me.rtfSQL.Dock = System.Windows.Forms.DockStyle.Fill
            Me.rtfSQL.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Me.rtfSQL.Location = New System.Drawing.Point(0, 0)
            Me.rtfSQL.Name = "txtSQL"
            Me.rtfSQL.Size = New System.Drawing.Size(530, 84)
            Me.rtfSQL.TabIndex = 4
            Me.rtfSQL.Tag = "txtSQL"
            Me.rtfSQL.Text = ""
            '
            'mnuCommit
            '
            Me.mnuCommit.Index = 2
            Me.mnuCommit.Text = "&Commit"
            Me.mnuCommit.Visible = False
            '
            'mnuSeparatorEdit2
            '
            Me.mnuSeparatorEdit2.Index = 6
            Me.mnuSeparatorEdit2.Text = "-"
            '
            'mnuSeparatorEdit1
            '
            Me.mnuSeparatorEdit1.Index = 2
            Me.mnuSeparatorEdit1.Text = "-"
            '
            'mnuSeparatorExplain
            '
            Me.mnuSeparatorExplain.Index = 5
            Me.mnuSeparatorExplain.Text = "-"
            '
            'splSQL
            '
            Me.splSQL.Dock = System.Windows.Forms.DockStyle.Top
            Me.splSQL.Location = New System.Drawing.Point(0, 112)
            Me.splSQL.Name = "spl1"
            Me.splSQL.Size = New System.Drawing.Size(720, 3)
            Me.splSQL.TabIndex = 8
            Me.splSQL.TabStop = False
            '
            'pnlSQL
            '
            Me.pnlSQL.Controls.Add(Me.rtfSQL)
            Me.pnlSQL.Controls.Add(Me.splBind)
            Me.pnlSQL.Controls.Add(Me.dgVariable)
            Me.pnlSQL.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlSQL.Location = New System.Drawing.Point(0, 28)
            Me.pnlSQL.Name = "pnlSQL"
            Me.pnlSQL.Size = New System.Drawing.Size(720, 84)
            Me.pnlSQL.TabIndex = 7
            '
            'mnuSavefile
            '
            Me.mnuSavefile.Index = 2
            Me.mnuSavefile.Shortcut = System.Windows.Forms.Shortcut.CtrlS
            Me.mnuSavefile.Text = "上書き保存(&S)"
            AddHandler Me.mnuSavefile.Click, AddressOf Me.mnuSavefile_Click
            '
            'tbrCut
            '
            Me.tbrCut.ImageIndex = 5
            Me.tbrCut.Tag = "EditCut"
            Me.tbrCut.ToolTipText = "切り取り"
            '
            'mnuRedo
            '
            Me.mnuRedo.Index = 1
            Me.mnuRedo.Shortcut = System.Windows.Forms.Shortcut.CtrlY
            Me.mnuRedo.Text = "やり直し(&R)"
            AddHandler Me.mnuRedo.Click, AddressOf Me.mnuRedo_Click
            '
            'tbrOpen
            '
            Me.tbrOpen.ImageIndex = 3
            Me.tbrOpen.Tag = "FileOpen"
            Me.tbrOpen.ToolTipText = "開く"
            '
            'tbrSeparator3
            '
            Me.tbrSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
            '
            'tbrSeparator2
            '
            Me.tbrSeparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
            '
            'mnuFile
            '
            Me.mnuFile.Index = 0
            Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpenfile, Me.mnuSeparatorFile1, Me.mnuSavefile, Me.mnuSaveas, Me.mnuSaveto, Me.mnuSeparatorFile2, Me.mnuExit})
            Me.mnuFile.Text = "ファイル(&F)"
            '
            'mnuHelpabout
            '
            Me.mnuHelpabout.Index = 2
            Me.mnuHelpabout.Text = "バージョン情報(&A)"
            AddHandler Me.mnuHelpabout.Click, AddressOf Me.mnuHelpabout_Click
            '
            'mnuBeginTrans
            '
            Me.mnuBeginTrans.Index = 1
            Me.mnuBeginTrans.Text = "&BeginTrans"
            Me.mnuBeginTrans.Visible = False
            '
            'mnuSaveto
            '
            Me.mnuSaveto.Index = 4
            Me.mnuSaveto.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftS
            Me.mnuSaveto.Text = "結果を保存(&R)"
            AddHandler Me.mnuSaveto.Click, AddressOf Me.mnuSaveto_Click
            '
            'MainForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.ClientSize = New System.Drawing.Size(720, 373)
            Me.Controls.Add(Me.tabResult)
            Me.Controls.Add(Me.splSQL)
            Me.Controls.Add(Me.pnlSQL)
            Me.Controls.Add(Me.tbarMain)
            Me.Controls.Add(Me.sbarMain)
            Me.Menu = Me.mnuMain
            Me.Name = "frmSQL"
            CType(Me.sbpStatus3, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.sbpMessage, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.sbpUserName, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dgVariable, System.ComponentModel.ISupportInitialize).EndInit()
            Me.pnlSQL.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
