' Builds a tab page that shows query results in a read-only grid filling the page, with an empty
' context menu attached to the page. It also keeps the result table separately and records
' executed SQL in a history list with the newest statement first.
Namespace SQLShower
Friend Class QueryResultTab
    Inherits System.Windows.Forms.TabPage

    Private m_Grid As System.Windows.Forms.DataGrid
    Private m_Table As System.Data.DataTable
    Private m_ContextMenu As System.Windows.Forms.ContextMenu
    Friend CommandHistory As New System.Collections.Specialized.StringCollection
    Friend Sub New()
        MyBase.New()
        Try
            Me.m_Table = New System.Data.DataTable
            Me.m_Grid = New System.Windows.Forms.DataGrid
            ' BeginInit suspends initialization of the grid and table until the matching EndInit
            ' calls at the end of the try block, so these calls must stay paired.
            CType(Me.m_Grid, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.m_Table, System.ComponentModel.ISupportInitialize).BeginInit()
            'dgResult
            With Me.m_Grid
                .CaptionForeColor = System.Drawing.SystemColors.ActiveCaptionText
                .CaptionVisible = False
                .Dock = System.Windows.Forms.DockStyle.Fill
                .HeaderForeColor = System.Drawing.SystemColors.ControlText
                .Location = New System.Drawing.Point(0, 0)
                .Name = "dgResult"
                .Tag = "dgResult"
                .ReadOnly = True
                .Size = New System.Drawing.Size(712, 196)
                .TabIndex = 6
                .RowHeaderWidth = 17
            End With

            Me.Controls.Add(Me.m_Grid)
            'cm
            Me.m_ContextMenu = New ContextMenu
            ' The menu is attached to the tab page rather than the grid, and it starts with no
            ' items.
            Me.ContextMenu = Me.m_ContextMenu
            'pagina
            Me.Tag = ""
            CType(Me.m_Grid, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.m_Table, System.ComponentModel.ISupportInitialize).EndInit()
        Catch ex As Exception
            ' Any setup failure is shown and then swallowed, so the tab can still be created with
            ' only part of its setup done.
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Friend Property ResultTable() As System.Data.DataTable
        Get
            Return Me.m_Table
        End Get
        Set(ByVal Value As System.Data.DataTable)
            ' Setting this only replaces the stored table, and nothing in this class binds it to
            ' the grid.
            Me.m_Table = Value
        End Set
    End Property
    ''' <summary>
    ''' Duplicate statements are not filtered, so running the same statement twice adds two entries.
    ''' </summary>
    Friend Sub InsertSqlLog(ByVal sql As String)
        ' The newest statement comes first, as OnPopup lists it.
        Me.CommandHistory.Insert(0, sql)
    End Sub
    Friend ReadOnly Property ResultGrid() As System.Windows.Forms.DataGrid
        Get
            Return Me.m_Grid
        End Get
    End Property
End Class
End Namespace
