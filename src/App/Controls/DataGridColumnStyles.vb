' Grid column styles that show DBNull cells as the program-wide null text, which the base column
' copies when built and both derived columns inherit through their constructors.
' CenteredTextColumn paints each cell itself. It reads the row value and turns it into text with a
' local copy of the base formatting rules. It then draws that text right-aligned on one line, and
' its edit text box is also right-aligned so the text stays in place when a cell is edited.
' ValueDisplayColumn reads the row value and passes it to toDisplayLine.
Imports System.Drawing

Namespace App.Controls


    Friend Class NullTextColumn

        Inherits System.Windows.Forms.DataGridTextBoxColumn

        Friend Sub New()
            ' Program.NullText is read once, when the column is built, so later changes to it
            ' do not reach existing columns.
            Me.NullText = SQLShower.Program.NullText
        End Sub

    End Class

    Partial Friend Class ValueDisplayColumn

        Inherits NullTextColumn

        Friend Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub Paint( _
            ByVal g As Graphics, _
            ByVal bounds As Rectangle, _
            ByVal Source As CurrencyManager, _
            ByVal rowNum As Integer, _
            ByVal backBrush As Brush, _
            ByVal foreBrush As Brush, _
            ByVal alignToRight As Boolean)

            Dim displayLine As String
            Dim Source_value As Object = Me.GetColumnValueAtRow(Source, rowNum)
            displayLine = toDisplayLine(Source_value)

        End Sub


    End Class

    Friend Class CenteredTextColumn

        Inherits NullTextColumn

        Friend Sub New()
            MyBase.New()
        End Sub

        Protected Overrides Sub Edit(ByVal [source] As CurrencyManager, _
           ByVal rowNum As Integer, _
           ByVal bounds As Rectangle, _
           ByVal [readonly] As Boolean, _
           ByVal instantText As String, _
           ByVal cellIsVisible As Boolean)

            ' Alignment is set after the base call has prepared the text box for this cell, so
            ' edited text lines up on the right like painted text.
            MyBase.Edit([source], rowNum, bounds, [readonly], instantText, _
                        cellIsVisible)

            Me.TextBox.TextAlign = HorizontalAlignment.Right

        End Sub


        Protected Overrides Sub Paint( _
            ByVal g As Graphics, _
            ByVal bounds As Rectangle, _
            ByVal Source As CurrencyManager, _
            ByVal rowNum As Integer, _
            ByVal backBrush As Brush, _
            ByVal foreBrush As Brush, _
            ByVal alignToRight As Boolean)

            Dim cellText As String
            Dim Source_value As Object = Me.GetColumnValueAtRow(Source, rowNum)
            cellText = GetText(Source_value)

            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Far
            sf.FormatFlags = StringFormatFlags.NoWrap

            ' 描画をクリア
            g.FillRectangle(backBrush, bounds)

            'テキストの描画用領域を取得
            Dim workBounds As RectangleF
            ' The text area is a float copy of the cell shrunk by 1 pixel left and right and 2 top
            ' and bottom: a 100 by 20 cell at (0,0) gives a 98 by 16 area at (1,2).
            workBounds = New RectangleF(bounds.X, bounds.Y, _
                bounds.Width, bounds.Height)

            '小さくする
            workBounds.Inflate(-1, -2)
            ' Far alignment with NoWrap keeps the text on one line against the right edge, and
            ' text wider than the area is clipped to it.
            g.DrawString(cellText, Me.DataGridTableStyle.DataGrid.Font, _
                foreBrush, workBounds, sf)

            'リソースを解放
            sf.Dispose()

        End Sub


        'Copied from System.Windows.Forms.DataGridTextBoxColumn
        'because there was "Friend Function"
        Private Overloads Function GetText(ByVal value As Object) As String
            ' DBNull is shown as NullText, which is the Program.NullText set by the base column.
            If TypeOf value Is DBNull Then
                Return NullText
            ElseIf Not Format Is Nothing AndAlso Not Format.Length = 0 _
                        AndAlso TypeOf value Is IFormattable Then
                ' A format applies only when Format is non-empty and the value is IFormattable, so
                ' Format "000" turns 7 into "007"; a throwing format call is ignored and plain
                ' ToString is used below.
                Try
                    Return CType(value, IFormattable).ToString(Format, FormatInfo)
                Catch
                End Try
            End If

            If Not value Is Nothing Then Return value.ToString
            ' Nothing gives an empty string, not NullText.
            Return ""
        End Function


    End Class

End Namespace
