Imports System.Reflection
Imports System.Runtime.ExceptionServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Namespace SQLShower.Tests

    ''' <summary>
    ''' Drives the program's forms from a test as a person would: a timer answers every message
    ''' box (its text goes to Boxes), fills the input box, and runs the queued Steps, one a tick,
    ''' on the newest form shown.
    ''' </summary>
    Friend Class Driver
        Implements IDisposable

        Private starting As Boolean
        Private WithEvents Ticker As New Timer With {.Interval = 50}

        Friend Sub New(ParamArray steps() As Action(Of Form))
            Boxes.Clear()
            Answer = DialogResult.OK
            Ui.Steps.Clear()
            For Each s As Action(Of Form) In steps
                Ui.Steps.Enqueue(s)
            Next
            Ticker.Start()
        End Sub

        Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
            Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible)
            If f Is Nothing Then
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                ' Mono's message box is a form that keeps its text in msgbox_text.
                Boxes.Add(Part(Of String)(f, "msgbox_text"))
                f.DialogResult = Answer
            ElseIf TypeOf f Is InputBoxForm Then
                Part(Of TextBox)(f, "txtInput").Text = Input
                Part(Of Button)(f, "cmdOK").PerformClick()
            ElseIf Steps.Count > 0 AndAlso Not starting Then
                ' Run from the form's queue, not inside this tick, so the timer keeps answering
                ' the dialogs the step opens.
                Dim s As Action(Of Form) = Steps.Dequeue()
                starting = True
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    starting = False
                                                    s(f)
                                                End Sub))
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Ticker.Dispose()
        End Sub

    End Class

    Friend Module Ui

        Friend ReadOnly Boxes As New List(Of String)
        Friend ReadOnly Steps As New Queue(Of Action(Of Form))
        Friend Answer As DialogResult
        Friend Input As String = ""

        Friend ReadOnly UserName As String = Env("PGUSER", "postgres")
        Friend ReadOnly Password As String = Env("PGPASSWORD", "postgres")
        Friend ReadOnly Port As String = Env("PGPORT", "5432")
        Friend ReadOnly Database As String = Env("PGDATABASE", "postgres")

        Private Function Env(name As String, fallback As String) As String
            Dim v As String = Environment.GetEnvironmentVariable(name)
            Return If(String.IsNullOrEmpty(v), fallback, v)
        End Function

        ''' <summary>
        ''' A private field of the program's forms, as the designer declares it (WithEvents ones
        ''' behind a leading underscore).
        ''' </summary>
        Friend Function Part(Of T)(owner As Object, name As String) As T
            Dim f As FieldInfo = Nothing
            Dim ty As Type = owner.GetType()
            While f Is Nothing
                f = If(ty.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance), ty.GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance))
                ty = ty.BaseType
            End While
            Return CType(f.GetValue(owner), T)
        End Function

        ''' <summary>Calls a protected event raiser, such as a context menu's OnPopup.</summary>
        Friend Sub Raise(owner As Object, name As String, e As EventArgs)
            owner.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(owner, {e})
        End Sub

        Friend Sub Click(owner As Object, menu As String)
            Part(Of MenuItem)(owner, menu).PerformClick()
        End Sub

        ''' <summary>Fills the login dialog and clicks Login.</summary>
        Friend Sub LogIn(login As Form, user As String, password As String, host As String, port As String)
            Part(Of TextBox)(login, "txtUser").Text = user
            Part(Of TextBox)(login, "txtPassword").Text = password
            Part(Of TextBox)(login, "txtHostName").Text = host
            Part(Of TextBox)(login, "txtPort").Text = port
            Part(Of TextBox)(login, "txtDB").Text = Database
            Part(Of Button)(login, "cmdLogin").PerformClick()
        End Sub

        ''' <summary>
        ''' Starts the program with Program.Main, logs in, runs body on the main window, then
        ''' closes it unless body did.
        ''' </summary>
        Friend Sub WithMain(body As Action(Of MainForm))
            Dim failure As Exception = Nothing
            Using d As New Driver(Sub(f) LogIn(f, UserName, Password, "localhost", Port),
                                  Sub(f)
                                      Try
                                          body(CType(f, MainForm))
                                      Catch ex As Exception
                                          failure = ex
                                      End Try
                                      If f.Visible Then f.Close()
                                  End Sub)
                Program.Main()
            End Using
            If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
        End Sub

        ''' <summary>Puts sql in the editor and clicks the menu item, as F5 and its kin do.</summary>
        Friend Sub Run(main As MainForm, sql As String, Optional menu As String = "mnuExec")
            Part(Of RichTextBox)(main, "rtfSQL").Text = sql
            Click(main, menu)
        End Sub

        Friend Function Sheet(main As MainForm, Optional index As Integer = -1) As QueryResultTab
            Dim tabs As TabControl = Part(Of TabControl)(main, "tabResult")
            Return CType(tabs.TabPages(If(index < 0, tabs.SelectedIndex, index)), QueryResultTab)
        End Function

    End Module

End Namespace
