''' <summary>
''' Drives the main form end to end through ProgramRun: each test writes the workbooks with
''' TestFolders, answers the open dialog with the workbook path, clicks Open and Compile, then
''' checks the status text, the message boxes met, the progress bar and the object files left in the
''' user data folder. The duplicate test scripts its own run, because it must read and close the
''' errors form while that form is still open.
''' </summary>
Public Class CompileTests
    Private Const Success = "Custom User Attributes: Compile Successful."

    ''' <summary>
    ''' The workbook path leads the answer queue because the Open click shows the file dialog first;
    ''' extra answers serve later boxes in order. Values are captured inside the script, since the
    ''' form is closed once the script returns.
    ''' </summary>
    Private Shared Function OpenAndCompile(folders As TestFolders, ParamArray answers As String()) As (Run As ProgramRun, Status As String, ProgressVisible As Boolean)
        Dim run As New ProgramRun({folders.Workbook}.Concat(answers).ToArray())
        Dim status As String = Nothing
        Dim progressVisible As Boolean
        run.Start(folders.Args, Sub(form)
                                    form.cmdOpen.PerformClick()
                                    form.cmdCompile.PerformClick()
                                    status = form.tbStatus.Text
                                    progressVisible = form.Controls("CompileProgressBar").Visible
                                End Sub)
        Return (run, status, progressVisible)
    End Function

    <Fact>
    Public Sub Compile_WritesEachRowToTheObjectFilesOfItsUnitsBasis()
        Using folders As New TestFolders()
            folders.WriteRules("PUMP", "TANK")
            ' These go to sheet rows 11 to 15. An ALL COMPONENTS row reaches every component, a
            ' BOTH row both files, and an IP or MET row only that file, as the expected lists
            ' below show.
            folders.WriteAttributes({"ALL COMPONENTS", "BOTH", "ALL_BOTH", 1.0, 1.0},
                                    {"PUMP", "IP", "PUMP_IP", 2.0, 5.0, "real >0"},
                                    {"PUMP", "MET", "PUMP_MET", 3.0, 3.0},
                                    {"TANK", "BOTH", "TANK_BOTH", 4.0, 4.0},
                                    {"ALL COMPONENTS", "IP", "ALL_IP", 5.0, 6.0})
            Dim result = OpenAndCompile(folders)

            ' With no answer left, the success box takes its first button; its entry reads title,
            ' colon, text, which is the form the Success constant has.
            Assert.Equal({Success}, result.Run.Messages)
            Assert.Equal("Quit Application or" & vbCrLf & "Modify UserAttributesCust.xlsm and Recompile", result.Status)
            Assert.False(result.ProgressVisible)
            ' Keeps only the object and slot name. For PUMP the two all-components rows come first
            ' in sheet order, then its own row; PUMP SHEET, which SPREAD ties to PUMP, gets the
            ' same slots, and TANK gets no PUMP row.
            Dim ip = folders.Slots("ipuser.aee").Select(Function(s) s.Split("="c)(0).Trim())
            Assert.Equal({"PUMP: ALL_BOTH", "PUMP: ALL_IP", "PUMP: PUMP_IP", "PUMP SHEET: ALL_BOTH", "PUMP SHEET: ALL_IP", "PUMP SHEET: PUMP_IP",
                          "TANK: ALL_BOTH", "TANK: ALL_IP", "TANK: TANK_BOTH"}, ip)
            Dim met = folders.Slots("metuser.aee").Select(Function(s) s.Split("="c)(0).Trim())
            Assert.Equal({"PUMP: ALL_BOTH", "PUMP: PUMP_MET", "PUMP SHEET: ALL_BOTH", "PUMP SHEET: PUMP_MET", "TANK: ALL_BOTH", "TANK: TANK_BOTH"}, met)

            Dim pumpIp = folders.Slots("ipuser.aee").Where(Function(s) s.Contains("PUMP_IP =")).ToList()
            ' Whole values are compared; the PUMP and PUMP SHEET values differ only in their Row
            ' Num part.
            Assert.Equal("PUMP: PUMP_IP = Name#@!@#_$T$_CPUMP_IP#$!$#Slot Type#@!@#_$T$_N6#$!$#New Number#@!@#_$T$_N2#$!$#Row Num#@!@#_$T$_N5#$!$#Write To Card#@!@#_$T$_B0", pumpIp(0))
            Assert.Equal("PUMP SHEET: PUMP_IP = Name#@!@#_$T$_CPUMP_IP#$!$#Slot Type#@!@#_$T$_N6#$!$#New Number#@!@#_$T$_N2#$!$#Row Num#@!@#_$T$_N 5012#$!$#Write To Card#@!@#_$T$_B0", pumpIp(1))
        End Using
    End Sub

    <Fact>
    Public Sub Compile_WithoutTheRulesWorkbook_Terminates()
        Using folders As New TestFolders()
            ' No rules workbook is written, so compile stops at CODEMENU with no message box and
            ' before the IP object file exists.
            folders.WriteAttributes({"PUMP", "IP", "PUMP_IP", 1.0, 1.0})
            Dim result = OpenAndCompile(folders)

            Assert.Empty(result.Run.Messages)
            Assert.Equal("Compile Terminated: Error in processing CODEMENU:UserAttributesCust_Rules.xlsx" & vbCrLf, result.Status)
            Assert.False(IO.File.Exists(IO.Path.Combine(folders.UserData, "ipuser.aee")))
        End Using
    End Sub

    <Fact>
    Public Sub Compile_WhenTheObjectFileCannotBeWritten_Terminates()
        Using folders As New TestFolders()
            folders.WriteRules("PUMP")
            folders.WriteAttributes({"PUMP", "IP", "PUMP_IP", 1.0, 1.0})
            ' A folder with the IP object file's name makes writing that file fail, which ends in
            ' the message CreateUserAttribD0File sets at ErrorCreatingD0File.
            IO.Directory.CreateDirectory(IO.Path.Combine(folders.UserData, "ipuser.aee"))
            Dim result = OpenAndCompile(folders)

            Assert.Empty(result.Run.Messages)
            Assert.Equal("Compile Terminated: Error in writing the IP object file" & vbCrLf, result.Status)
        End Using
    End Sub

    <Fact>
    Public Sub Compile_WithDuplicates_ShowsThemInTheErrorGridAndStops()
        Using folders As New TestFolders()
            folders.WriteRules("PUMP")
            ' Row 12 repeats the internal name of row 11, and its New Number 2 equals that of the
            ' all-components row 13; both findings are expected against row 12 and PUMP.
            folders.WriteAttributes({"PUMP", "IP", "HEAD", 1.0, 1.0},
                                    {"PUMP", "IP", "HEAD", 2.0, 2.0},
                                    {"ALL COMPONENTS", "IP", "FLOW", 2.0, 3.0})
            Dim run As New ProgramRun(folders.Workbook)
            Dim grid As New List(Of String)
            Dim status As String = Nothing
            Dim visibleBeforeClose, visibleAfterClose As Boolean
            run.Start(folders.Args, Sub(form)
                                        form.cmdOpen.PerformClick()
                                        form.cmdCompile.PerformClick()
                                        status = form.tbStatus.Text
                                        ' The errors form is open right after the Compile click
                                        ' returns, so it does not block the script.
                                        Dim errors = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Name = "UserAttribErrors")
                                        For Each row As DataGridViewRow In CType(errors.Controls("UserAttribErrorForm"), DataGridView).Rows
                                            grid.Add(String.Join("|", row.Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value)))
                                        Next
                                        visibleBeforeClose = form.Controls("CompileProgressBar").Visible
                                        CType(errors.Controls("ErrorsFormClose"), Button).PerformClick()
                                        visibleAfterClose = form.Controls("CompileProgressBar").Visible
                                    End Sub)

            Assert.Equal({"12|PUMP|Duplicate Internal Name", "12|PUMP|Duplicate New Number"}, grid)
            Assert.Equal("Compile Terminated: Error in processing UserAttributesCust.xlsm" & vbCrLf, status)
            ' The progress bar stays visible while the errors form is open and hides only when its
            ' Close button is clicked.
            Assert.True(visibleBeforeClose)
            Assert.False(visibleAfterClose)
            Assert.False(IO.File.Exists(IO.Path.Combine(folders.UserData, "ipuser.aee")))
        End Using
    End Sub

    <Fact>
    Public Sub Open_EnablesCompileForAWorkbookOnly()
        Using folders As New TestFolders()
            Dim other = IO.Path.Combine(folders.UserData, "notes.txt")
            IO.File.WriteAllText(other, "")
            ' The workbook is an empty text file, yet Compile becomes enabled for it, so Open
            ' judges the chosen path, not the file's content.
            IO.File.WriteAllText(folders.Workbook, "")
            ' Answers in order: the text file for the first open dialog, OK for the wrong-file
            ' box, then the workbook for the second open dialog.
            Dim run As New ProgramRun(other, "OK", folders.Workbook)
            Dim enabledAfterOther, enabledAfterWorkbook As Boolean
            run.Start(folders.Args, Sub(form)
                                        form.cmdOpen.PerformClick()
                                        enabledAfterOther = form.cmdCompile.Enabled
                                        form.cmdOpen.PerformClick()
                                        enabledAfterWorkbook = form.cmdCompile.Enabled
                                    End Sub)

            Assert.Equal({"Wrong File Selection: Click the Open UserAttributesCust.xlsm Button to Select the Correct File."}, run.Messages)
            Assert.False(enabledAfterOther)
            Assert.True(enabledAfterWorkbook)
        End Using
    End Sub
End Class
