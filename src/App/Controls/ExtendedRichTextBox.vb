Imports System.Runtime.InteropServices

Namespace App.Controls
    Public Class ExtendedRichTextBox
        Inherits System.Windows.Forms.RichTextBox

        Private Const IMF_DUALFONT As Integer = &H80
        Private Const WM_USER As Integer = &H400
        ''' <summary>
        ''' Rich edit messages are offsets from WM_USER: &amp;H400 + 120 = &amp;H478 and &amp;H400 +
        ''' 121 = &amp;H479.
        ''' </summary>
        Private Const EM_SETLANGOPTIONS As Integer = (WM_USER + 120)
        Private Const EM_GETLANGOPTIONS As Integer = (WM_USER + 121)

        <DllImport("user32.dll", EntryPoint:="SendMessage", SetLastError:=True, CharSet:=CharSet.Auto)> _
        Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        End Function

        Public Sub New()
            MyBase.New()

            ' Define an array for the current options and the ones to set
            Dim optionContainer() As Integer = New Integer(1) {}

            optionContainer(0) = 0
            ' Reading MyBase.Handle makes the control create its window now, inside the
            ' constructor, so these messages have a window to go to.
            optionContainer(0) = SendMessage(MyBase.Handle, EM_GETLANGOPTIONS, 0, 0)

            ' The current options go back without IMF_DUALFONT, so Latin text keeps the editor's font.
            optionContainer(1) = optionContainer(0) And Not IMF_DUALFONT
            SendMessage(MyBase.Handle, EM_SETLANGOPTIONS, 0, optionContainer(1))

        End Sub

    End Class

End Namespace
