Namespace SQLShower.Tests

    Public Class RuleTests

        <Fact>
        Public Sub ByteaTextPassesNullThrough()
            Assert.Same(DBNull.Value, HexConverter.ToByteaString(DBNull.Value))
            ' Each byte becomes two lowercase hex digits after the \x prefix, so 0, 255, 16 give
            ' \x00ff10. DBNull comes back as the same instance.
            Assert.Equal("\x00ff10", HexConverter.ToByteaString(New Byte() {0, 255, 16}))
        End Sub

        <Fact>
        Public Sub ServerVersionKeepsMajorAndMinor()
            ' The shared ServerVersion is saved and restored, so other tests see the real server's
            ' value. Here "9.6.24" is cut to its major and minor parts, "9.6".
            Dim version As String = Program.ServerVersion
            Program.ServerVersion = "9.6.24"
            Try
                Assert.Equal("9.6", Program.GetServerVersion())
            Finally
                Program.ServerVersion = version
            End Try
        End Sub

        <Fact>
        Public Sub HistoryCaptionIsOneLineAndCutOnlyPastMaxLength()
            ' "select", one space and 23 x's make exactly 30 characters, so the caption is
            ' flattened but not cut.
            Dim item As New App.Controls.SnippetMenuItem(New TextBox(), "select" & vbCrLf & New String("x"c, 23))
            Assert.Equal("select " & New String("x"c, 23), item.Text)
            item.SnippetText = New String("y"c, 31)
            ' One character over the limit cuts the caption to 30 plus "...", while SnippetText
            ' keeps all 31 characters.
            Assert.Equal(New String("y"c, 30) & "...", item.Text)
            Assert.Equal(New String("y"c, 31), item.SnippetText)
        End Sub

    End Class

End Namespace
