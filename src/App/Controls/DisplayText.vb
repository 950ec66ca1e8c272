Namespace App.Controls

    Partial Friend Class SnippetMenuItem

        ''' <summary>
        ''' 表示用の文字列: 改行とタブを空白にした1行を、MaxLength 桁を超える分は "..." で切る.
        ''' </summary>
        Private Function toCaption(ByVal pText As String) As String
            ' Flattening comes first, so the length check below counts the one-line form that is
            ' actually shown.
            Dim line As String = ToOneLine(pText)
            ' Only text strictly longer than MaxLength is cut: with MaxLength 30, a 30-character
            ' line stays whole, while 31 characters become the first 30 plus "...".
            If line.Length > Me.MaxLength Then
                line = line.Substring(0, Me.MaxLength) & "..."
            End If
            Return line
        End Function

        ''' <summary>
        ''' vbCrLf is replaced before the lone vbCr and vbLf, so a CR LF pair gives one space, not
        ''' two. Each tab is one space too, so vbLf followed by vbTab gives two.
        ''' </summary>
        Friend Shared Function ToOneLine(ByVal pText As String) As String
            Return pText.Replace(vbCrLf, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ")
        End Function

    End Class

    Partial Friend Class ValueDisplayColumn

        ''' <summary>
        ''' 値の1行表示. DBNull は NullText.
        ''' </summary>
        Private Function toDisplayLine(ByVal value As Object) As String
            ' DBNull is tested before conversion because Convert.ToString would turn it into an
            ' empty string, and NullText would never appear.
            If TypeOf value Is DBNull Then
                Return NullText
            End If
            Return SnippetMenuItem.ToOneLine(Convert.ToString(value))
        End Function

    End Class

End Namespace
