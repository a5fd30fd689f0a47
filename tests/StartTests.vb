Imports System.IO
Imports System.Reflection
Imports UserAttributes.EEHTMLHelp

''' <summary>
''' Checks how the form starts with three or fewer arguments, and the help button, whose topic the
''' HtmlHelp stub writes to Console.Out.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub WithThreeArguments_TheFormAsksToOpenTheWorkbook()
        Dim run As New ProgramRun()
        Dim compileEnabled, progressVisible As Boolean
        Dim status As String = Nothing
        ' These folders need not exist for the form to open; Compile stays disabled until a
        ' workbook is opened.
        run.Start({"userdata", "help", "source"}, Sub(form)
                                                       compileEnabled = form.cmdCompile.Enabled
                                                       progressVisible = form.Controls("CompileProgressBar").Visible
                                                       status = form.tbStatus.Text
                                                   End Sub)
        Assert.False(compileEnabled)
        Assert.False(progressVisible)
        Assert.StartsWith("Click 'Open UserAttributesCust.xlsm'", status)
        Assert.Empty(run.Messages)
    End Sub

    <Fact>
    Public Sub WithFewerArguments_TheMessageShowsAndTheFormCloses()
        Dim run As New ProgramRun()
        ' With two arguments the start-up box shows and the main form never does; with no answers,
        ' the box gets its first button.
        run.Start({"userdata", "help"})
        Assert.False(run.MainFormSeen)
        Assert.StartsWith("Error: Run the Custom User Attributes Application from the Tools Menu", Assert.Single(run.Messages))
    End Sub

    <Fact>
    Public Sub Help_FirstClickDisplaysTheTopic()
        Dim output = CaptureOutput(Sub(form) ClickHelp(form))
        Assert.Equal("file:///help\Icarus.htm#cshid=1001" & Environment.NewLine, output)
    End Sub

    <Fact>
    Public Sub Quit_ClosesTheFormAndTheHelp()
        Dim help As EEHelp = Nothing
        Dim closed As Boolean
        Dim output = CaptureOutput(Sub(form)
                                       ClickHelp(form)
                                       ' Reads the private _help field by reflection so the helper
                                       ' can still be called after the form is gone.
                                       help = CType(GetType(frmUsrAttrib).GetField("_help", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), EEHelp)
                                       form.cmdExitApp.PerformClick()
                                       closed = form.IsDisposed
                                       ' The output holds only the first topic, so this call after
                                       ' Quit is expected to write nothing.
                                       help.DisplayHTMLHelp("after quit")
                                   End Sub)
        Assert.True(closed)
        Assert.Equal("file:///help\Icarus.htm#cshid=1001" & Environment.NewLine, output)
    End Sub

    Private Shared Sub ClickHelp(form As frmUsrAttrib)
        ' Controls returns a plain Control, which has no public PerformClick, so its protected
        ' OnClick is invoked to raise Click.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.Controls("cmdHelp"), {EventArgs.Empty})
    End Sub

    Private Shared Function CaptureOutput(script As Action(Of frmUsrAttrib)) As String
        ' Console.SetOut is process-wide; this relies on the assembly's disabled test
        ' parallelization, and Finally restores the writer even when Start throws.
        Dim original = Console.Out
        Dim output As New StringWriter()
        Console.SetOut(output)
        Try
            Call New ProgramRun().Start({"userdata", "help", "source"}, script)
        Finally
            Console.SetOut(original)
        End Try
        Return output.ToString()
    End Function
End Class
