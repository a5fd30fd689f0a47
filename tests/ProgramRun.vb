Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program through its own entry point on a new thread, with the given arguments, and
''' answers its modal dialogs as a user would: each dialog takes the next answer (a button's text
''' for a message box, a file path for the open dialog; a message box with none left gets its
''' first button). Once the main form shows, the script runs on it; the form is then closed.
''' </summary>
Friend Class ProgramRun
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of String)
    Public MainFormSeen As Boolean
    ' Set when a dialog was answered, so that the script waits until the program has gone on.
    Private answered As Boolean
    Private failure As Exception
    Private script As Action(Of frmUsrAttrib)

    Public Sub New(ParamArray answers As String())
        For Each a In answers
            Me.Answers.Enqueue(a)
        Next
    End Sub

    Public Sub Start(args As String(), Optional script As Action(Of frmUsrAttrib) = Nothing)
        failure = Nothing
        Me.script = script
        Dim ui As New Thread(Sub() RunProgram(args))
        ui.IsBackground = True
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        If Not ui.Join(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("The program did not close.")
        If failure IsNot Nothing Then Throw New Exception("The program failed.", failure)
    End Sub

    ' Runs on the UI thread: both timers tick inside the program's message loops, modal ones too.
    Private Sub RunProgram(args As String())
        Try
            Using dialogs As New System.Windows.Forms.Timer() With {.Interval = 50}, scripted As New System.Windows.Forms.Timer() With {.Interval = 50}
                AddHandler dialogs.Tick, AddressOf AnswerDialogs
                AddHandler scripted.Tick, AddressOf RunScript
                dialogs.Start()
                scripted.Start()
                Call GetType(frmUsrAttrib).Assembly.EntryPoint.Invoke(Nothing, New Object() {args})
            End Using
        Catch ex As Exception
            failure = If(failure, ex)
        End Try
    End Sub

    Private Sub RunScript(sender As Object, e As EventArgs)
        If answered Then answered = False : Return
        Dim form = Application.OpenForms.OfType(Of frmUsrAttrib)().FirstOrDefault(Function(f) f.Visible AndAlso Not f.IsDisposed)
        If form Is Nothing OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Modal) Then Return
        CType(sender, System.Windows.Forms.Timer).Stop()
        MainFormSeen = True
        Try
            script?.Invoke(form)
        Catch ex As Exception
            failure = ex
        End Try
        If Not form.IsDisposed Then form.Close()
    End Sub

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each dialog In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.Visible).ToList()
            Try
                Dim buttons = dialog.Controls.OfType(Of Button)()
                Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If text IsNot Nothing Then
                    Messages.Add(dialog.Text & ": " & CStr(text.GetValue(dialog)))
                    Dim answer = If(Answers.Count > 0, Answers.Dequeue(), buttons.First().Text)
                    buttons.First(Function(b) b.Text = answer).PerformClick()
                Else
                    dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Answers.Dequeue()
                    buttons.First(Function(b) b.Text = "Open").PerformClick()
                End If
            Catch ex As Exception
                failure = If(failure, ex)
                dialog.Close()
            End Try
            answered = True
        Next
    End Sub
End Class
