' Drives a small Windows Forms tool for editing and compiling a custom user attributes workbook.
' Load reads three command-line arguments into fields: the user data folder, the help folder and
' the source folder. Open lets the user pick the workbook, launches it and derives the folder that
' Compile later passes to CreateFile together with the data and source folders. Compile stays
' disabled until Open has recorded a folder, and Delete disables it again after removing the
' compiled ipuser.aee and metuser.aee from the data folder. The nested Centered_MessageBox centers
' a message box over the form while it is in scope, and the help object is created on first use
' and closed when the form goes away.
Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Threading
Imports UserAttributes.EEHTMLHelp


Public Class frmUsrAttrib
    ''' <summary>
    ''' Data folder from the first argument; it is the open dialog's starting folder and the folder
    ''' the compiled .aee files are deleted from.
    ''' </summary>
    Dim strUserDataPath As String
    Dim strSourceDir As String

    Dim strCustUserAttrFile As String
    ''' <summary>
    ''' Set in cmdOpen_Click and read by cmdCompile_Click; while it is empty, Compile stays
    ''' disabled.
    ''' </summary>
    Dim strCustUserAttrPath As String

    Dim strHelpFile As String
    Dim strHelpFileBase As String
    ''' <summary>
    ''' Topic id appended as the cshid fragment of the help URL in cmdHelp_Click.
    ''' </summary>
    Dim Help_ID As String = "1001"

    'Help Section
    Private _help As EEHelp
    'Help Section End

    Public Sub frmUsrAttrib_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load

        ' Each handler clears the shared error flag and message before doing its work.
        g_bErrorFlag = False
        g_strErrorMsg = ""
        strCustUserAttrFile = ""
        strCustUserAttrPath = ""

        Try
            ' Get Parameter values from the command line

            Dim args As ReadOnlyCollection(Of String)
            ' With fewer than three arguments, Item throws and the Catch closes the form. The
            ' order must be data folder, help folder, source folder.
            args = My.Application.CommandLineArgs()
            strUserDataPath = args.Item(0)
            strHelpFile = args.Item(1) & "\Icarus.htm"
            ' Both help fields hold the same path; the base one initialises help and the other
            ' builds the topic URL.
            strHelpFileBase = args.Item(1) & "\Icarus.htm"
            strSourceDir = (args.Item(2))
            cmdCompile.Enabled = False
            CompileProgressBar.Hide()
            Me.Show()
            tbStatus.Text = "Click 'Open UserAttributesCust.xlsm' " & vbCrLf & "Select & Open the UserAttributesCust.xlsm File for Editing."

        Catch ex As Exception
            ' If the program is run on its own - errors out trying to read args
            Dim result As MsgBoxResult
            result = MessageBox.Show("Run the Custom User Attributes Application from the Tools Menu in ACCE/AICE.", "Error", MessageBoxButtons.OK)
            If result = MsgBoxResult.Ok Then

                Me.Close()
            End If
        End Try


    End Sub

    Private Sub cmdOpen_Click(sender As Object, e As EventArgs) Handles cmdOpen.Click

        g_bErrorFlag = False
        g_strErrorMsg = ""

        ' Clearing FileName first means a cancelled dialog leaves it empty, and the extension and
        ' path checks below rely on that.
        dlgUserAttribOpen.FileName = ""
        dlgUserAttribOpen.ShowReadOnly = False
        dlgUserAttribOpen.FilterIndex = 1
        dlgUserAttribOpen.InitialDirectory = strUserDataPath

        'Limits the file selection to the file(s) of interest
        ' open file dialog box to select the file(s) you wish to open

        dlgUserAttribOpen.ShowDialog()

        ' On cancel, the previous selection stays in strCustUserAttrFile.
        If Not dlgUserAttribOpen.FileName = "" Then

            strCustUserAttrFile = (dlgUserAttribOpen.FileName)

        End If

        ' Only the exact suffix of the platform's separator and "UserAttributesCust.xlsm" is
        ' stripped, e.g. "C:\Data\UserAttributesCust.xlsm" gives "C:\Data"; any other file name
        ' leaves the full file path.
        strCustUserAttrPath = Replace(strCustUserAttrFile, IO.Path.DirectorySeparatorChar & "UserAttributesCust.xlsm", "")

        Dim path As String = dlgUserAttribOpen.FileName
        Dim extension As String = System.IO.Path.GetExtension(path)

        ' The comparison is case-sensitive, so an extension such as .XLSM falls to the wrong-file
        ' branch.
        If extension = ".xlsm" Or extension = ".xlsx" Then

            If Not path = "" Then
                Try
                    ' A failure here is reported only in the status box, and the Compile state
                    ' below is still updated.
                    Process.Start(path)

                Catch ex As Exception
                    tbStatus.Text = "Error: Excel Not Found"
                End Try
            End If

            ' Any non-empty selection gives a non-empty value here, either the folder or the full
            ' file path. For example, choosing C:\Data\Other.xlsx enables Compile with the full
            ' file path.
            If strCustUserAttrPath = "" Then
                cmdCompile.Enabled = False
            Else
                cmdCompile.Enabled = True
                tbStatus.Text = "Click Compile after customizing the UserAttributesCust.xlsm file. " & vbCrLf & "(Ensure that the Excel is closed before compiling)"
            End If
        ElseIf Not path = "" Then
            ' Wrong File Selected; a cancelled dialog leaves the path empty and shows nothing.
            MessageBox.Show("Click the Open UserAttributesCust.xlsm Button to Select the Correct File.", "Wrong File Selection", System.Windows.Forms.MessageBoxButtons.OK)

        End If

    End Sub

    ''' <summary>
    ''' Also wired to the progress bar's Click, so clicking the bar calls CreateFile again with the
    ''' same folders.
    ''' </summary>
    Public Sub cmdCompile_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdCompile.Click, CompileProgressBar.Click

        g_bErrorFlag = False
        g_strErrorMsg = ""

        tbStatus.Text = "Compiling UserAttributesCust.xlsm"

        ' The wait cursor covers CreateFile, which runs synchronously on the UI thread.
        Cursor.Current = Cursors.WaitCursor

        CreateFile(strCustUserAttrPath, strUserDataPath, strSourceDir)

        Cursor.Current = Cursors.Arrow

    End Sub

    Public Sub cmdExitApp_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdExitApp.Click

        Me.Close()

    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        Dim rConfirmDelete As Microsoft.VisualBasic.MsgBoxResult
        Dim CompiledipuserFile As String
        Dim CompiledmetuserFile As String


        g_bErrorFlag = False
        g_strErrorMsg = ""

        ' Both compiled files sit directly in the data folder from the first argument.
        CompiledipuserFile = strUserDataPath & "\ipuser.aee"
        CompiledmetuserFile = strUserDataPath & "\metuser.aee"

        ' The helper must exist before MessageBox.Show so that its queued search runs inside the
        ' message box's modal loop. Leaving the Using block stops any further searches.
        Using New Centered_MessageBox(Me)

            rConfirmDelete = MessageBox.Show("Are you sure you want to permanently delete the compiled custom user attribute files?", "Delete Files", System.Windows.Forms.MessageBoxButtons.YesNo)

        End Using

        If rConfirmDelete = vbYes Then


            ' Only ipuser.aee decides whether anything is deleted; metuser.aee is removed inside
            ' this branch when present. An exception from either delete shows its message and
            ' returns with Compile's state unchanged.
            If My.Computer.FileSystem.FileExists(CompiledipuserFile) Then

                Try
                    My.Computer.FileSystem.DeleteFile(CompiledipuserFile)
                    If My.Computer.FileSystem.FileExists(CompiledmetuserFile) Then
                        My.Computer.FileSystem.DeleteFile(CompiledmetuserFile)
                    End If
                Catch ex As Exception
                    tbStatus.Text = ex.Message
                    Return
                End Try

                cmdCompile.Enabled = False
                tbStatus.Text = "Compiled Custom User Attribute Files Deleted." & vbCrLf & "Select & Open the UserAttributesCust.xlsm File for Editing or" & vbCrLf & "Quit Application"

            Else
                Using New Centered_MessageBox(Me)
                    MessageBox.Show("The files you are trying to delete do not exist")
                End Using
                tbStatus.Text = "Click 'Open UserAttributesCust.xlsm' " & vbCrLf & "Select & Open the UserAttributesCust.xlsm File for Editing."
            End If

        End If


    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        g_bErrorFlag = False
        g_strErrorMsg = ""


        ' The first click creates and initialises the help object; every click shows the topic.
        If _help Is Nothing Then

            _help = New EEHelp()

            If _help IsNot Nothing Then
                _help.InitHTMLHelp(strHelpFileBase)
            End If

        End If

        Try

            Dim helpFile As String = String.Format("file:///{0}#cshid={1}", strHelpFile, Help_ID)
            _help.DisplayHTMLHelp(helpFile)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try


    End Sub

    ''' <summary>
    ''' Help is closed both here and in FormClosing, so CloseHTMLHelp can run on both paths.
    ''' </summary>
    Private Sub cmdDelete_Disposed(sender As Object, e As EventArgs) Handles cmdDelete.Disposed
        ' clean up
        If _help IsNot Nothing Then
            _help.CloseHTMLHelp()
        End If
    End Sub

    Private Sub frmUsrAttrib_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing


        g_bErrorFlag = False
        g_strErrorMsg = ""
        ' clean up
        If _help IsNot Nothing Then
            _help.CloseHTMLHelp()
        End If

    End Sub
    ''' <summary>
    ''' Centers the next standard dialog shown on the owner's thread over the owner form, for as
    ''' long as the instance is not disposed.
    ''' </summary>
    Class Centered_MessageBox
        Implements IDisposable

        ''' <summary>
        ''' Count of search attempts; Dispose sets it to -1 so that any search still queued returns
        ''' at once.
        ''' </summary>
        Private mTries As Integer = 0
        Private mOwner As Form

        'Constructor - set properties for the dialog.
        Public Sub New(owner As Form)
            mOwner = owner
            ' BeginInvoke queues findDialog on the owner's thread. It runs only once messages are
            ' processed again, which happens inside the message box's own loop.
            owner.BeginInvoke(New MethodInvoker(AddressOf findDialog))
        End Sub

        'Find the message box dialog and center it over the owner
        Private Sub findDialog()
            If mTries < 0 Then Return
            Dim callback As EnumThreadWndProc = AddressOf checkWindow
            ' EnumThreadWindows returns True when checkWindow never stopped it, meaning no dialog
            ' yet, and the search is then queued again. Increment returns the new count, so
            ' searches stop once it reaches 10, ten at most.
            If EnumThreadWindows(GetCurrentThreadId(), callback, IntPtr.Zero) Then
                If Interlocked.Increment(mTries) < 10 Then
                    mOwner.BeginInvoke(New MethodInvoker(AddressOf findDialog))
                End If
            End If
        End Sub

        'Enumerate pointers to windows.  Check that the window class is a dialog
        '  and center it over the parent form
        Private Function checkWindow(hWnd As IntPtr, lp As IntPtr) As Boolean
            Dim sb As StringBuilder = New StringBuilder(260)
            GetClassName(hWnd, sb, sb.Capacity)
            ' #32770 is the Win32 dialog window class; any other window continues the enumeration.
            If sb.ToString() <> "#32770" Then Return True

            Dim frmRect As Rectangle = New Rectangle(mOwner.Location, mOwner.Size)
            Dim dlgRect As RECT
            GetWindowRect(hWnd, dlgRect)
            ' Example: a form at X 100 with width 800 and a dialog of width 400 give X = 100 +
            ' (800 - 400) \ 2 = 300. Integer division drops half pixels, and the dialog keeps its
            ' size.
            MoveWindow(hWnd, frmRect.Left + (frmRect.Width - dlgRect.Right + dlgRect.Left) \ 2,
                          frmRect.Top + (frmRect.Height - dlgRect.Bottom + dlgRect.Top) \ 2,
                          dlgRect.Right - dlgRect.Left,
                          dlgRect.Bottom - dlgRect.Top, True)

            ' Returning False ends the enumeration, so EnumThreadWindows returns False and
            ' findDialog stops queuing itself.
            Return False
        End Function

        'Dispose - stop looking for the dialog
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Marks the helper finished so a pending findDialog does nothing.
            mTries = -1
        End Sub

        'pinvoke declarations
        Private Delegate Function EnumThreadWndProc(hWnd As IntPtr, lp As IntPtr) As Boolean
        <System.Runtime.InteropServices.DllImport("user32.dll")> Private Shared Function EnumThreadWindows(tid As Integer, callback As EnumThreadWndProc, lp As IntPtr) As Boolean
        End Function
        <System.Runtime.InteropServices.DllImport("kernel32.dll")> Private Shared Function GetCurrentThreadId() As Integer
        End Function
        <System.Runtime.InteropServices.DllImport("user32.dll")> Private Shared Function GetClassName(hWnd As IntPtr, buffer As StringBuilder, buflen As Integer) As Integer
        End Function
        Private Structure RECT
            Public Left As Integer, Top As Integer, Right As Integer, Bottom As Integer
        End Structure
        ''' <summary>
        ''' ByRef lets the native call fill the RECT in place.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("user32.dll")> Private Shared Function GetWindowRect(hWnd As IntPtr, ByRef rc As RECT) As Boolean
        End Function
        <System.Runtime.InteropServices.DllImport("user32.dll")> Private Shared Function MoveWindow(hWnd As IntPtr, x As Integer, y As Integer, w As Integer, h As Integer, repaint As Boolean) As Boolean
        End Function

    End Class
End Class
