' Turns byte arrays into hex text, plain or as PostgreSQL bytea, passing DBNull through unchanged.
Namespace SQLShower
#Region "内部コードの取り扱い"
    Public Class HexConverter

        Inherits System.Object

        Friend Shared Function ToHexString(ByVal value As Object) As Object

            If value Is DBNull.Value Then '     DBNull
                Return DBNull.Value
            End If

            Dim hexText As String = ""
            Dim bytes As Byte()


            ' Any value but DBNull must be a Byte array; each byte becomes two uppercase hex
            ' digits, so {10, 255} gives "0AFF" and an empty array gives "".
            bytes = CType(value, Byte())

            Dim i As Integer
            For i = 0 To bytes.Length - 1
                hexText = hexText + bytes(i).ToString("X2")
            Next

            Return hexText
        End Function

        Friend Shared Function ToByteaString(ByVal value As Object) As Object
            ' PostgreSQL's bytea text: "\x" and two lowercase hex digits per byte. DBNull passes
            ' through unchanged.
            If value Is DBNull.Value Then
                Return DBNull.Value
            End If
            ' {10, 255} gives "\x0aff".
            Return "\x" & CStr(ToHexString(value)).ToLower()
        End Function

    End Class
#End Region
End Namespace
