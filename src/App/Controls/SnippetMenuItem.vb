' Menu item holding a snippet that, when clicked, replaces the whole text of the text box it was
' built for. The full snippet is kept in _text, while the menu caption is made from it by
' toCaption, both at construction and whenever SnippetText is set.
Imports System.Windows.Forms

Namespace App.Controls


    Partial Friend Class SnippetMenuItem

        Inherits MenuItem

        Private _text As String = ""
        '表示桁数
        Private _dispLen As Integer = 30        'Default

        ''デフォルトコンストラクタ
        Friend Sub New()
            MyBase.New()
        End Sub

        Friend Sub New(ByVal piTB As System.Windows.Forms.TextBoxBase)
            ' Only the constructors taking a text box attach the click handler, so an item built
            ' with the parameterless one does nothing when clicked.
            MyClass.New()
            pTB = piTB
            Me.initEventHandler()
        End Sub

        Friend Sub New(ByVal piTB As System.Windows.Forms.TextBoxBase, ByVal pText As String)
            MyClass.New(piTB)
            ' The snippet is stored before the caption is made, so SnippetText keeps it even when
            ' toCaption throws and the error is only shown.
            Try
                '保管
                _text = pText
                '表示形式へ変換
                Me.Text = toCaption(pText)

            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.ToString)
            End Try

        End Sub

        ''EventHandler Initialize
        Private Sub initEventHandler()
            AddHandler Me.Click, AddressOf Me_PasteText
        End Sub

        Private Sub Me_PasteText(ByVal sender As Object, ByVal e As System.EventArgs)
            '置き換え
            pTB.Text = Me.SnippetText
        End Sub

        'the number of Display
        Friend Property MaxLength() As Integer
            Get
                Return _dispLen
            End Get
            Set(ByVal Value As Integer)
                _dispLen = Value
            End Set
        End Property

        '表示(元表示を書き換えて)
        Friend Property SnippetText() As String
            Get
                Return _text
            End Get
            Set(ByVal Value As String)
                _text = Value
                '表示形式へ変換
                Me.Text = (toCaption(_text))
            End Set
        End Property

        Private pTB As System.Windows.Forms.TextBoxBase

    End Class


End Namespace
