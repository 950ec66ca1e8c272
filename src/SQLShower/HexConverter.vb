Namespace SQLShower
#Region "内部コードの取り扱い"
    Public Class HexConverter

        Inherits System.Object

        Friend Shared Function ToHexString(ByVal yuusibaito As Object) As Object

            ' DBNull passes through unchanged. Any other value that is not a Byte array makes the
            ' CType below throw.
            If yuusibaito Is DBNull.Value Then '     DBNull
                Return DBNull.Value
            End If

            Dim strParam As String = ""
            Dim bitung As Byte()


            bitung = CType(yuusibaito, Byte())

            Dim i As Integer
            For i = 0 To CType(bitung, Array).Length - 1
                ' Two uppercase hex digits per byte, e.g. {10, 255} gives "0AFF". An empty array
                ' gives "".
                strParam = strParam + (bitung(i)).ToString("X2")
            Next

            Return strParam
        End Function

        Friend Shared Function ToByteaString(ByVal yuusibaito As Object) As Object
            ' PostgreSQL's bytea text: "\x" and two lowercase hex digits per byte. DBNull passes
            ' through unchanged.
            If yuusibaito Is DBNull.Value Then
                Return DBNull.Value
            End If
            Return "\x" & CStr(ToHexString(yuusibaito)).ToLower()
        End Function

    End Class
#End Region
End Namespace
