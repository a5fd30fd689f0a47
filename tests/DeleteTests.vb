''' <summary>
''' Checks the Delete button through ProgramRun: after a compile, with a confirmation answered No
''' and then Yes, and with no object files present at all.
''' </summary>
Public Class DeleteTests
    <Fact>
    Public Sub Delete_AfterACompile_RemovesBothFilesOnYesOnly()
        Using folders As New TestFolders()
            folders.WriteRules("PUMP")
            folders.WriteAttributes({"PUMP", "BOTH", "PUMP_TAG", 1.0, 1.0})
            Dim ip = IO.Path.Combine(folders.UserData, "ipuser.aee")
            Dim met = IO.Path.Combine(folders.UserData, "metuser.aee")
            ' Answers: workbook path for the open dialog, OK for the success box, No for the first
            ' delete confirmation, Yes for the second.
            Dim run As New ProgramRun(folders.Workbook, "OK", "No", "Yes")
            Dim keptOnNo As Boolean
            Dim status As String = Nothing
            run.Start(folders.Args, Sub(form)
                                        form.cmdOpen.PerformClick()
                                        form.cmdCompile.PerformClick()
                                        form.cmdDelete.PerformClick()
                                        keptOnNo = IO.File.Exists(ip) AndAlso IO.File.Exists(met)
                                        form.cmdDelete.PerformClick()
                                        status = form.tbStatus.Text
                                    End Sub)

            Assert.True(keptOnNo)
            Assert.False(IO.File.Exists(ip))
            Assert.False(IO.File.Exists(met))
            Assert.StartsWith("Compiled Custom User Attribute Files Deleted.", status)
        End Using
    End Sub

    <Fact>
    Public Sub Delete_WithNoFiles_SaysTheyDoNotExist()
        Using folders As New TestFolders()
            ' The single Yes answers the first box Delete shows; the last message is expected to
            ' say the files are missing.
            Dim run As New ProgramRun("Yes")
            run.Start(folders.Args, Sub(form) form.cmdDelete.PerformClick())

            Assert.EndsWith(": The files you are trying to delete do not exist", run.Messages.Last())
        End Using
    End Sub
End Class
