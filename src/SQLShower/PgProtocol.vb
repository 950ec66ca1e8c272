' Pairs a protocol version number with its version string, both fixed by the constructor and
' exposed only through read-only properties.
Imports System

Namespace SQLShower

	Public Class PgProtocol
		Private m_ProtocolVersion As Integer
		Public ReadOnly Property ProtocolVersion() As Integer
			Get
				Return m_ProtocolVersion
			End Get
		End Property

		Private m_VersionString As String
		Public ReadOnly Property VersionString() As String
			Get
				Return m_VersionString
			End Get
		End Property

		''' <summary>
		''' Both arguments are stored as given without checks, so any integer and a null string are
		''' accepted.
		''' </summary>
		Sub New(ByVal ver As Integer, ByVal str As String)
			m_ProtocolVersion = ver
			m_VersionString = str
		End Sub
	End Class
End Namespace
