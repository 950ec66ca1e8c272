' Modal prompt: PromptForInput fills the message, title and default text, shows the form and
' returns what OK stored.
Namespace SQLShower
    Partial Public Class InputBoxForm

        ' Windows フォーム デザイナでの推奨される必要なコード
        Public Sub New()
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Only OK writes this, trimmed, so closing another way returns "" the first time, or the
        ''' last OK value if the form is shown again.
        ''' </summary>
        Private InpText As String = ""

        Public Function PromptForInput(ByVal Message As String, Optional ByVal Title As String = "入力", _
                                     Optional ByVal DefaultInputString As String = "") As String
            Me.lblMessage.Text = Message
            Me.Text = Title
            Me.txtInput.Text = DefaultInputString
            Me.ShowDialog()
            Return Me.InpText
        End Function

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
            Me.InpText = txtInput.Text.Trim()
            Me.Close()
        End Sub

    End Class
End Namespace
