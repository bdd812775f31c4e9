' Test driver for ADUtil: runs ADUtil.Main as ADUtil's start command does (this process's
' arguments are ADUtil's command line), answers every message box, printing "msgbox: <text>", and
' plays the steps read from standard input on the open form, then closes it. Steps:
' "set <control> <text>", "click <button>", "state" (prints the focus, the list and the fields).
Imports System.Reflection
Imports System.Windows.Forms

Module Driver
    Private ReadOnly steps As New Queue(Of String)
    Private busy As Boolean
    Private answerTimer As Timer

    Sub Main()
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            steps.Enqueue(line)
            line = Console.ReadLine()
        End While
        ' Two timers: a message box opened by a step blocks that step's tick, not the other timer's.
        answerTimer = New Timer With {.Interval = 50}
        AddHandler answerTimer.Tick, AddressOf AnswerMessageBox
        answerTimer.Start()
        Dim stepTimer As New Timer With {.Interval = 50}
        AddHandler stepTimer.Tick, AddressOf PlayNextStep
        stepTimer.Start()
        Global.ADUtil.ADUtil.Main()
    End Sub

    Private Sub AnswerMessageBox(sender As Object, e As EventArgs)
        For Each open As Form In Application.OpenForms
            If TypeOf open IsNot Global.ADUtil.ADUtil AndAlso open.Visible Then
                Dim text As FieldInfo = open.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Console.WriteLine("msgbox: " & CStr(text.GetValue(open)))
                ' Answered as a user does, with its default button. Each action shows one box at
                ' most, so the timer then waits for the next step (on Mono, a timer still running
                ' when the form closes in its Load keeps the program alive).
                answerTimer.Stop()
                open.AcceptButton.PerformClick()
                Return
            End If
        Next
    End Sub

    Private Sub PlayNextStep(sender As Object, e As EventArgs)
        Dim form As Form = Application.OpenForms.OfType(Of Global.ADUtil.ADUtil)().FirstOrDefault()
        If busy OrElse form Is Nothing OrElse Not form.Visible OrElse Application.OpenForms.Count > 1 Then Return
        busy = True
        If steps.Count = 0 Then
            form.Close()
        Else
            answerTimer.Start()
            Play(form, steps.Dequeue())
        End If
        busy = False
    End Sub

    Private Sub Play(form As Form, stepLine As String)
        Dim words As String() = stepLine.Split(New Char() {" "c}, 3)
        Select Case words(0)
            Case "set"
                form.Controls(words(1)).Text = If(words.Length > 2, words(2), "")
            Case "click"
                CType(form.Controls(words(1)), Button).PerformClick()
            Case "state"
                Dim list As ListBox = CType(form.Controls("lstUserId"), ListBox)
                Console.WriteLine("state: focus=" & If(form.ActiveControl Is Nothing, "", form.ActiveControl.Name) &
                                  " list=" & String.Join(",", list.Items.Cast(Of Object)()) &
                                  " id=" & form.Controls("txtUserId").Text &
                                  " first=" & form.Controls("txtFirstName").Text &
                                  " last=" & form.Controls("txtLastName").Text)
        End Select
    End Sub
End Module
