' Compiles the user attribute workbook into D0 files through Excel automation. CreateFile attaches
' to Excel or starts it, reads the component list and the slot cross reference from the rules
' workbook, then reads every attribute row of the custom workbook, and only after that writes the
' IP and MET files. Each reading step fills module-level arrays that later steps use, so the call
' order matters. Each step reports failure only by setting g_bErrorFlag and g_strErrorMsg, which
' CreateFile checks after every step before jumping to the Excel cleanup. Attribute rows are
' sorted into four arrays by units basis and component scope, checked for duplicates, and later
' written slot by slot, with a second write to cross-referenced objects.
Partial Module Main
#Region "Variables"
    'Flag used to indicate a Run Time Error
    Public g_bErrorFlag As Boolean
    ''' <summary>
    ''' Status text set together with g_bErrorFlag by whichever step failed; CreateFile copies it
    ''' into the status box.
    ''' </summary>
    Public g_strErrorMsg As String

    'Set to true to show messages
    Const B_SHOWDEBUGMSG As Boolean = False
    ''' <summary>
    ''' Sentinel text that ends every row scan and the header column scan in both workbooks.
    ''' </summary>
    Private Const STREND As String = "###END###"
    Private Const gTITLE_USERATTRIB As String = "Custom User Attributes"

    'Array to hold data from "CODEMENU" sheet in UserAttributesCust_Rules.xlsx
    Dim ArrICComp() As String
    'Array to hold spreadsheet cross reference data from "SPREAD" sheet in UserAttributesCust_Rules.xlsx
    Dim ArrSpreadXRef(,) As String

    'Array to hold all data in all the sheets from UserAttributesCust.xlsm
    Dim m_App As Microsoft.Office.Interop.Excel.Application
    ''' <summary>
    ''' Each of these four arrays has 7 columns filled by AddToAnArray: 0 component, 1 internal
    ''' attribute, 2 encoded slot value, 3 new number, 4 row number, 5 sheet row, 6 units basis.
    ''' </summary>
    Dim Arr_IP_AllComp(,) As String
    Dim Arr_MET_AllComp(,) As String
    Dim Arr_IP_SpecificComp(,) As String
    Dim Arr_MET_SpecificComp(,) As String
    ''' <summary>
    ''' Next free row in the matching array; AddToAnArray advances these through its ByRef
    ''' parameter, and GetUserAttributes resets them to 0 before each read.
    ''' </summary>
    Dim num_Arr_IP_AllComp As Integer
    Dim num_Arr_MET_AllComp As Integer
    Dim num_Arr_IP_SpecificComp As Integer
    Dim num_Arr_MET_SpecificComp As Integer

    'Column & Row constants for applicable column in UserAttributesCust.xlsm
    Const RowStart_UserAttrib As Integer = 11
    Const ColumnICObj As Integer = 2
    Const ColumnUnitsBasis As Integer = 3
    Const ColumnIntAttrib As Integer = 4
    ''' <summary>
    ''' Same column as ColumnIntAttrib, so the internal attribute column is also read as a slot
    ''' property under its row-10 header.
    ''' </summary>
    Const ColumnSlotPropertyStart As Integer = 4
    ''' <summary>
    ''' Column holding the end marker in header row 10, found at run time by GetUserAttributes;
    ''' ConstructSlotValue reads properties from ColumnSlotPropertyStart through this column.
    ''' </summary>
    Dim ColumnSlotPropertyEnd As Integer

    'Column constants for applicable column in UserAttributesCust.xlsm
    Const ColumnNewNumber As Integer = 8
    Const ColumnRowNumber As Integer = 11

    'File names for Icarus files that get loaded on the Aspen Plus Aspen Hysys Backup.
    Const TEMPFILE_DOIP As String = "IPUser"
    Const TEMPFILE_DOMET As String = "METUser"

    'Variables for prgress bar
    Private stepvalue As Integer
#End Region
    ''' <summary>
    ''' Runs the whole compile; the three paths are the folder of the custom workbook, the output
    ''' folder and the folder of the rules workbook. Every exit after Excel is obtained passes
    ''' through ReleaseExcel.
    ''' </summary>
    Public Sub CreateFile(ByRef strCustUserAttrPath As String, ByRef strUserDataPath As String, ByRef strSourceDir As String)
        frmUsrAttrib.CompileProgressBar.Show()
        frmUsrAttrib.CompileProgressBar.Value = 0

        ' Resets the shared progress counter so each compile starts the bar from the bottom.
        stepvalue = 0
        UpdateProgressIndicator()

        ' Set only when this compile starts Excel itself, so a running Excel that the user works
        ' in is not quit.
        Dim blnExcelStarted As Boolean = False

        Try
            ' This attaches to a running Excel if there is one, and otherwise starts a new
            ' instance. The Quit call at the end closes only an instance started here.
            m_App = DirectCast(System.Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
        Catch ex1 As Exception
            Try
                ' Oops, no instance is running. Start one...
                m_App = CreateObject("Excel.Application")
                blnExcelStarted = True

            Catch ex2 As Exception
                ' Oops, EXCEL is not available on this computer...
                frmUsrAttrib.tbStatus.Text = "Error: Excel Not Found"
                ' Returns before any workbook is touched; no COM object exists yet, so there is
                ' nothing to release.
                Exit Sub
            End Try
        End Try

        UpdateProgressIndicator()

        Dim strIcarusPath As String
        Dim strCodeMenuPath As String
        Dim strLocCustUserAttrPath As String
        strIcarusPath = strSourceDir
        strLocCustUserAttrPath = strCustUserAttrPath
        Dim blnIcarusValueChanged As Boolean = False

        'Get the List of Icarus Componments along with attributes from "CODEMENU" sheet in UserAttributesCust_Rules.xlsx
        GetIcarusComponentList(strIcarusPath)

        ' Each step reports failure only through the flag, so checking after every call keeps
        ' later steps from running on arrays the failed step did not fill.
        If g_bErrorFlag Then
            frmUsrAttrib.tbStatus.Text = g_strErrorMsg
            GoTo ReleaseExcel
        End If

        'Get the Slot cross references  from "SPREAD" sheet in UserAttributesCust_Rules.xlsx
        GetIcarusSpreadsheetXRef(strIcarusPath)

        If g_bErrorFlag Then
            frmUsrAttrib.tbStatus.Text = g_strErrorMsg
            GoTo ReleaseExcel
        End If

        Dim blnHypospreadFileNotOpen As Boolean = False

        ' Fills the four attribute arrays and runs the duplicate check, which also sets the flag
        ' when duplicates are found.
        GetUserAttributes(strLocCustUserAttrPath)

        If g_bErrorFlag Then
            frmUsrAttrib.tbStatus.Text = g_strErrorMsg
            GoTo ReleaseExcel
        End If


        'Create the IP and MET user attribute D0 files
        CreateUserAttributesD0Files(strUserDataPath)

        If g_bErrorFlag Then
            frmUsrAttrib.tbStatus.Text = g_strErrorMsg
            GoTo ReleaseExcel
        End If

        frmUsrAttrib.tbStatus.Text = "Compile Successful"
        Dim strMessage As String
        strMessage = "Compile Successful."
        ' Fills the bar before the message, since the step count need not equal the maximum.
        frmUsrAttrib.CompileProgressBar.Value = frmUsrAttrib.CompileProgressBar.Maximum

        ' Wraps the single MessageBox.Show call; the helper is disposed as soon as the box closes.
        Using New frmUsrAttrib.Centered_MessageBox(frmUsrAttrib)
            Dim ReturnVal As MsgBoxResult
            ReturnVal = MessageBox.Show(strMessage, gTITLE_USERATTRIB, MessageBoxButtons.OK)
            ' MessageBox.Show returns a DialogResult; comparing it with MsgBoxResult.Ok works
            ' because both use 1 for OK.
            If (ReturnVal = MsgBoxResult.Ok) Then
                frmUsrAttrib.CompileProgressBar.Hide()
            End If
        End Using

        frmUsrAttrib.tbStatus.Text = "Quit Application or" + vbCrLf + "Modify UserAttributesCust.xlsm and Recompile"

' Common exit for success and for every failure after Excel was obtained.
ReleaseExcel:
        ' Quits only an Excel that this compile started; one that was already running stays open.
        If blnExcelStarted Then
            m_App.Quit()
        End If

        ' Releases the runtime callable wrapper, then forces a collection and waits for finalizers
        ' so no lingering COM reference keeps the Excel process alive.
        If System.Runtime.InteropServices.Marshal.IsComObject(m_App) Then
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(m_App)
        End If
        GC.Collect()
        GC.WaitForPendingFinalizers()

        ' Cleared so a later compile cannot reuse a released wrapper.
        m_App = Nothing
    End Sub
    ''' <summary>
    ''' Writes two files into strUserDataPath by calling CreateUserAttribD0File with a fixed file
    ''' name and process tag. For example, folder X gives X\IPUser for IP and X\METUser for MET.
    ''' </summary>
    Public Sub CreateUserAttributesD0Files(ByRef strUserDataPath As String)
        Dim strFileName As String
        Dim strProcess As String

        UpdateProgressIndicator()

        strFileName = strUserDataPath & "\" & TEMPFILE_DOIP
        strProcess = "IP"
        CreateUserAttribD0File(strFileName, strProcess)

        strFileName = strUserDataPath & "\" & TEMPFILE_DOMET
        strProcess = "MET"
        CreateUserAttribD0File(strFileName, strProcess)
    End Sub
    ''' <summary>
    ''' Writes every slot of one object. It scans all rows of Array1, a 7-column attribute array,
    ''' and for rows whose column 0 equals strObjectName ignoring case it writes column 1 as the
    ''' slot name and column 2 as the encoded value. Only a write that returns 0 is followed by
    ''' AddToSpreadsheet, which copies the slot to cross-referenced objects.
    ''' </summary>
    Public Sub WriteSlotsForICComp(ByRef Array1 As String(,), ByRef strObjectName As String)
        Dim iTotalRows As Integer
        Dim irow As Integer
        Dim strSlotName As String
        Dim strSlotValue As String

        ' StrComp treats Nothing as an empty string, so an empty name would match the unfilled
        ' rows at the end of the arrays; rejecting it up front avoids that.
        If Len(strObjectName) = 0 Then
            Return
        End If

        'Loop through all the slot values in the array containing all the slot property name and value and write them out

        iTotalRows = UBound(Array1)

        UpdateProgressIndicator()

        ' UBound gives the first-dimension upper bound, so the last row, left Nothing by ReDim, is
        ' also visited but never matches a non-empty name.
        For irow = 0 To iTotalRows
            If StrComp(strObjectName, Array1(irow, 0), CompareMethod.Text) = 0 Then
                strSlotName = Array1(irow, 1)
                strSlotValue = Array1(irow, 2)
                ' Rows with a blank internal attribute are skipped.
                If Len(strSlotName) > 0 Then
                    Dim strUnitID As String = Nothing
                    If CreateD0.LU_WriteSlotValue(strObjectName, strSlotName, strSlotValue, strUnitID) = 0 Then
                        'Procees after each slot value is written
                        AddToSpreadsheet(strObjectName, strSlotName, strSlotValue)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Reads UserAttributesCust.xlsm in two passes over column 4, from row 11 to the end marker.
    ''' The first pass counts non-blank rows to size the arrays, and the second hands each non-blank
    ''' row to AddDataToArrays. Header row 10 is scanned once to find the last property column. On
    ''' any error the handler sets the flag, closes the workbook if it was opened, and returns.
    ''' </summary>
    Public Sub GetUserAttributes(ByRef strUserAttribPath As String)
        Dim iRowCount As Integer
        Dim iRowTotal As Integer
        Dim iColIndex As Integer
        Dim strObjectName As String
        Dim blnExcelIsOpen As Boolean = False
        Dim blnMainBookOpen As Boolean = False
        Dim blnUserAttributesTabOpen As Boolean = False

        UpdateProgressIndicator()

        ' From here any runtime error jumps to the handler, including a missing file or a missing
        ' UserAttributes sheet.
        On Error GoTo ErrorGettingUserAttributes

        Dim strCustUserAttributesPath As String
        strCustUserAttributesPath = strUserAttribPath & "\UserAttributesCust.xlsm"

        blnExcelIsOpen = True
        Dim wkBook As Microsoft.Office.Interop.Excel.Workbook = m_App.Workbooks.Open(strCustUserAttributesPath)
        blnMainBookOpen = True

        Dim wksheet As Microsoft.Office.Interop.Excel.Worksheet
        wksheet = wkBook.Worksheets("UserAttributes")
        blnUserAttributesTabOpen = True

        Dim cell As Microsoft.Office.Interop.Excel.Range

        Dim strCellValue As String
        iRowCount = RowStart_UserAttrib
        iRowTotal = 0
        cell = wksheet.Cells(iRowCount, ColumnIntAttrib)

        'Get total number of rows in the spreadsheet to use to create the arrays that hold all the data
        While (StrComp(cell.Value(), STREND, CompareMethod.Text)) <> 0
            strCellValue = cell.Value()
            ' Blank rows are skipped rather than ending the scan; only the marker row stops it.
            ' Example: rows 11, 12 and 14 filled with the marker in row 15 gives iRowTotal 3.
            If (Len(strCellValue)) > 0 Then
                iRowTotal = iRowTotal + 1
            End If
            iRowCount = iRowCount + 1
            cell = wksheet.Cells(iRowCount, ColumnIntAttrib)
        End While

        ' Row 10 is the header row holding the slot property names that ConstructSlotValue pairs
        ' with each data row.
        iRowCount = 10
        iColIndex = ColumnSlotPropertyStart
        cell = wksheet.Cells(iRowCount, iColIndex)

        'Get data in the last column to find out how many slot property columns there are
        While (StrComp(cell.Value(), STREND, CompareMethod.Text)) <> 0
            iColIndex = iColIndex + 1
            cell = wksheet.Cells(iRowCount, iColIndex)
        End While
        ' This holds the marker's column, not the last named column.
        ColumnSlotPropertyEnd = iColIndex

        'Re-dimension the arrays to add one to the Total Number of Rows
        ReDim Arr_IP_AllComp(iRowTotal, 6)
        ReDim Arr_MET_AllComp(iRowTotal, 6)
        ReDim Arr_IP_SpecificComp(iRowTotal, 6)
        ReDim Arr_MET_SpecificComp(iRowTotal, 6)

        ' Counters restart at row 0 for this read; they also serve as the insert position in
        ' AddToAnArray.
        num_Arr_IP_AllComp = 0
        num_Arr_MET_AllComp = 0
        num_Arr_IP_SpecificComp = 0
        num_Arr_MET_SpecificComp = 0

        iRowCount = RowStart_UserAttrib
        iRowTotal = 0
        cell = wksheet.Cells(iRowCount, ColumnIntAttrib)

        'Loop through and get all the data in every column and put it into multiple arrays based on the IC component 
        'selections and whether they are Aspen Plus (IP:Process Design) or Aspen Hysys (MET:Enterprise Database) 
        While (StrComp(cell.Value(), STREND, CompareMethod.Text)) <> 0
            strCellValue = cell.Value()
            If (Len(strCellValue)) > 0 Then
                AddDataToArrays(wksheet, iRowCount)
            End If

            iRowCount = iRowCount + 1
            cell = wksheet.Cells(iRowCount, ColumnIntAttrib)
        End While

        ' Runs while the workbook is still open; its result is reported only through the error
        ' flag.
        CheckDuplicateValues()

        ' Closes the workbook so the Excel instance holds no open file when CreateFile releases
        ' it.
        wkBook.Close()
        wksheet = Nothing
        wkBook = Nothing
        cell = Nothing

        Exit Sub

ErrorGettingUserAttributes:
        g_bErrorFlag = True
        g_strErrorMsg = "Compile Terminated: Error in processing UserAttributesCust.xlsm" + vbCrLf

        ' blnMainBookOpen is set right after Open, so a failed Open skips the Close.
        If blnMainBookOpen Then
            wkBook.Close()
        End If

        wksheet = Nothing
        wkBook = Nothing
        cell = Nothing
        Exit Sub
    End Sub
    ''' <summary>
    ''' Builds the encoded slot value for one sheet row. For each column from
    ''' ColumnSlotPropertyStart to ColumnSlotPropertyEnd it pairs the row-10 header with the row's
    ''' cell and, when both are non-blank, appends ConstructSlotProperty's output, joining
    ''' properties with #$!$#. A non-empty result gets a final Write To Card property of type B with
    ''' value 0; a row with no filled properties returns an empty string.
    ''' </summary>
    Public Function ConstructSlotValue(ByRef wkSheet As Object, ByRef RowCount As Integer) As String
        Dim icolcounter As Integer
        Dim strSlotPropName As String
        Dim strSlotPropVal As String
        Dim strSlotValue As String
        Dim cell As Microsoft.Office.Interop.Excel.Range
        Dim iRow As Integer

        UpdateProgressIndicator()

        iRow = 10
        strSlotValue = ""

        For icolcounter = ColumnSlotPropertyStart To ColumnSlotPropertyEnd
            cell = wkSheet.Cells(iRow, icolcounter)
            strSlotPropName = cell.Value()

            cell = wkSheet.Cells(RowCount, icolcounter)
            strSlotPropVal = cell.Value()

            ' And, not AndAlso, evaluates both Len calls; Len of Nothing is 0, so empty headers or
            ' cells are skipped.
            If (Len(strSlotPropName) > 0 And Len(strSlotPropVal) > 0) Then
                If Len(strSlotValue) > 0 Then
                    strSlotValue = strSlotValue & "#$!$#"
                End If
                strSlotValue = strSlotValue & ConstructSlotProperty(strSlotPropName, strSlotPropVal)

                'Special attribute
                If strSlotPropName = "Scroll Val" Then
                    strSlotValue = strSlotValue & "#$!$#" &
                                   ConstructSlotProperty("Control", "Scroll List")
                End If
            End If
        Next

        If Len(strSlotValue) > 0 Then
            strSlotValue = strSlotValue & "#$!$#Write To Card#@!@#_$T$_B0"
        End If

        ConstructSlotValue = strSlotValue

        cell = Nothing
    End Function
    ''' <summary>
    ''' Encodes one property as the name, the #@!@#_$T$_ separator, a one-letter type and the value,
    ''' after rewriting some values. Because strSlotPropVal is ByRef, those rewrites also change the
    ''' caller's variable. Example: Slot Type with real &gt;=0 gives Slot Type#@!@#_$T$_N4, and Read
    ''' Only with yes gives Read Only#@!@#_$T$_B1.
    ''' </summary>
    Public Function ConstructSlotProperty(ByRef strSlotPropName As String, ByRef strSlotPropVal As String) As String
        'Description:
        '1. Constructs Slot Property for use in CreateD0
        '2. Converts Control, Read Only, Req Ind Into A For Usage In Aspen Plus D0 Files
        Dim strType As String
        Dim strDataType As String

        UpdateProgressIndicator()

        'Set the type for each slot property type so that it is recognized in CreateD0
        'The default is C (Character String)
        strType = ""
        ' An unlisted header falls to Case Else and is typed C with its value unchanged.
        Select Case strSlotPropName
            Case "Name"
                strType = "C"
            Case "Display Name"
                strType = "C"
            Case "Units"
                strType = "C"
            Case "Default"
                strType = "C"
            Case "Def Text"
                strType = "C"
            Case "Long Desc"
                strType = "C"
            Case "Control"
                strType = "C"
            Case "New Number"
                strType = "N"
            Case "Row Num"
                strType = "N"
            Case "Unit ID"
                strType = "N"
            Case "Unit Type ID"
                strType = "N"
            Case "Data Length"
                strType = "N"
            Case "Min"
                strType = "D"
            Case "Max"
                strType = "D"
            Case "Scroll Val"
                strType = "L"
                ' Comma-separated lists become line-feed separated, so a,b,c is stored as three
                ' lines.
                strSlotPropVal = Replace(strSlotPropVal, ",", vbLf)
            Case "Scroll Desc"
                strType = "L"
                strSlotPropVal = Replace(strSlotPropVal, ",", vbLf)
            Case "Slot Type"
                strType = "N"
                strDataType = strSlotPropVal
                Select Case strDataType
                    Case "char"
                        strSlotPropVal = "0"
                    Case "integer"
                        strSlotPropVal = "1"
                    Case "real"
                        strSlotPropVal = "2"
                    Case "int >=0"
                        strSlotPropVal = "3"
                    Case "real >=0"
                        strSlotPropVal = "4"
                    Case "int >0"
                        strSlotPropVal = "5"
                    Case "real >0"
                        strSlotPropVal = "6"
                    ' Type text not in this list is passed through unchanged and is still typed N.
                    Case Else
                End Select
                'Conversion:
                '   strSlotPropVal = "0"    →    Char
                '   strSlotPropVal = "1"    →    Integer
                '   strSlotPropVal = "2"    →    Real
                '   strSlotPropVal = "3"    →    Integer ≥ 0
                '   strSlotPropVal = "4"    →    Real ≥ 0
                '   strSlotPropVal = "5"    →    Integer >  0
                '   strSlotPropVal = "6"    →    Real >  0
            Case "Read Only"
                strType = "B"
                ' UCase makes the match case-insensitive; any text other than YES becomes 0.
                Select Case UCase(strSlotPropVal)
                    Case "YES"
                        strSlotPropVal = "1"
                    Case Else
                        strSlotPropVal = "0"
                End Select
            Case "Req Ind"
                strType = "N"
                Select Case UCase(strSlotPropVal)
                    Case "YES"
                        strSlotPropVal = "1"
                    Case Else
                        strSlotPropVal = "0"
                End Select
                '"Read Only" and "Req Ind" (now "Required") are Boolean Fields,
                '   strSlotPropVal = "0"    →    "No"
                '   strSlotPropVal = "1"    →    "Yes"
            Case Else
                strType = "C"
        End Select
        ConstructSlotProperty = strSlotPropName & "#@!@#_$T$_" & strType & strSlotPropVal
    End Function
    ''' <summary>
    ''' Reads one attribute row (component, units basis, internal attribute, encoded slot value, new
    ''' number, row number) and stores it in one or two of the four arrays. Units basis BOTH goes to
    ''' both IP and MET, IP goes to IP only, and any other text, blank included, goes to MET.
    ''' Component ALL COMPONENTS selects the All arrays, and anything else selects the Specific
    ''' arrays.
    ''' </summary>
    Public Sub AddDataToArrays(ByRef wkSheet As Object, ByRef RowCount As Integer)
        Dim blnAllSaveComp As Boolean = False
        Dim blnAllMetComp As Boolean = False
        Dim blnSpecificSaveComp As Boolean = False
        Dim blnSpecificMetComp As Boolean = False
        Dim strIC_Obj_Comp As String
        Dim strUnitsBasis As String
        Dim strIntAtr As String
        Dim strSlotValue As String
        Dim cell As Microsoft.Office.Interop.Excel.Range
        Dim strNewNumber As String
        Dim strRowNumber As String
        Dim strRowCount As String

        UpdateProgressIndicator()

        cell = wkSheet.Cells(RowCount, ColumnICObj)
        strIC_Obj_Comp = cell.Value()

        cell = wkSheet.Cells(RowCount, ColumnUnitsBasis)
        strUnitsBasis = cell.Value()

        cell = wkSheet.Cells(RowCount, ColumnIntAttrib)
        strIntAtr = cell.Value()

        strSlotValue = ConstructSlotValue(wkSheet, RowCount)

        cell = wkSheet.Cells(RowCount, ColumnNewNumber)
        strNewNumber = cell.Value()

        cell = wkSheet.Cells(RowCount, ColumnRowNumber)
        strRowNumber = cell.Value()

        ' The sheet row number is stored as text so that duplicate reports can point at the
        ' offending row.
        strRowCount = RowCount

        'If the ICComp is All For whichever process value then the user attribute will be added automatically to all
        'the components in the spreadsheet. Otherwise, it will be added only to those components selected in the spreadsheet.
        blnAllSaveComp = False
        blnAllMetComp = False
        blnSpecificSaveComp = False
        blnSpecificMetComp = False

        ' StrComp with CompareMethod.Text ignores case, so both, Both and BOTH all match.
        If StrComp(strUnitsBasis, "BOTH", CompareMethod.Text) = 0 Then
            If (StrComp(strIC_Obj_Comp, "ALL COMPONENTS", CompareMethod.Text) = 0) Then
                blnAllSaveComp = True
                blnAllMetComp = True
            Else
                blnSpecificSaveComp = True
                blnSpecificMetComp = True
            End If
        Else
            If (StrComp(strUnitsBasis, "IP", CompareMethod.Text) = 0) Then
                If (StrComp(strIC_Obj_Comp, "ALL COMPONENTS", CompareMethod.Text) = 0) Then
                    blnAllSaveComp = True
                Else
                    blnSpecificSaveComp = True
                End If
            Else
                ' Any basis that is neither BOTH nor IP lands here, so the row is treated as MET.
                If (StrComp(strIC_Obj_Comp, "ALL COMPONENTS", CompareMethod.Text) = 0) Then
                    blnAllMetComp = True
                Else
                    blnSpecificMetComp = True
                End If
            End If
        End If

        If blnAllSaveComp Then
            ' Passing the module counter ByRef lets AddToAnArray advance it for the next row.
            AddToAnArray(Arr_IP_AllComp, num_Arr_IP_AllComp, strIC_Obj_Comp, strIntAtr, strSlotValue, strNewNumber, strRowNumber, strRowCount, strUnitsBasis)
        End If

        If blnAllMetComp Then
            AddToAnArray(Arr_MET_AllComp, num_Arr_MET_AllComp, strIC_Obj_Comp, strIntAtr, strSlotValue, strNewNumber, strRowNumber, strRowCount, strUnitsBasis)
        End If

        If blnSpecificSaveComp Then
            AddToAnArray(Arr_IP_SpecificComp, num_Arr_IP_SpecificComp, strIC_Obj_Comp, strIntAtr, strSlotValue, strNewNumber, strRowNumber, strRowCount, strUnitsBasis)
        End If

        If blnSpecificMetComp Then
            AddToAnArray(Arr_MET_SpecificComp, num_Arr_MET_SpecificComp, strIC_Obj_Comp, strIntAtr, strSlotValue, strNewNumber, strRowNumber, strRowCount, strUnitsBasis)
        End If
        cell = Nothing
    End Sub
    ''' <summary>
    ''' Stores the seven values in row RowCount and then increments RowCount, which is the caller's
    ''' module counter. GetUserAttributes sizes each array to one more row than the non-blank count,
    ''' which covers every call made for that read.
    ''' </summary>
    Public Sub AddToAnArray(ByRef Arr(,) As String, ByRef RowCount As Integer, ByRef strICCompCode As String, ByRef strSlotName As String, ByRef strSlotValue As String, ByRef strNewNumber As String, ByRef strRowNumber As String, ByRef strRowCount As String, ByRef strICUnitBasis As String)
        UpdateProgressIndicator()

        Arr(RowCount, 0) = strICCompCode
        Arr(RowCount, 1) = strSlotName
        Arr(RowCount, 2) = strSlotValue
        Arr(RowCount, 3) = strNewNumber
        Arr(RowCount, 4) = strRowNumber
        Arr(RowCount, 5) = strRowCount
        Arr(RowCount, 6) = strICUnitBasis
        RowCount = RowCount + 1
    End Sub
    ''' <summary>
    ''' Fills ArrICComp with the non-blank column 4 entries of the CODEMENU sheet, from row 10 to
    ''' the end marker. A counting pass sizes the array and a second pass fills it. Failure sets the
    ''' error flag with a message naming the sheet.
    ''' </summary>
    Public Sub GetIcarusComponentList(ByRef strPath As String)
        Dim iRowCount As Integer
        Dim iIndex As Integer
        Dim cell As Microsoft.Office.Interop.Excel.Range
        Dim strICComp As String
        Dim blnExcelIsOpen As Boolean = False
        Dim blnCodeMenuFileOpen As Boolean = False


        UpdateProgressIndicator()

        On Error GoTo ErrorGettingIcarusCompList

        Dim strCustUserAttributesRules As String
        strCustUserAttributesRules = strPath & "\" & "UserAttributesCust_Rules.xlsx"

        blnExcelIsOpen = True


        Dim wkBook As Microsoft.Office.Interop.Excel.Workbook = m_App.Workbooks.Open(strCustUserAttributesRules)
        blnCodeMenuFileOpen = True

        Dim wksheet As Microsoft.Office.Interop.Excel.Worksheet
        wksheet = wkBook.Worksheets("CODEMENU")

        iRowCount = 10
        iIndex = 0
        cell = wksheet.Cells(iRowCount, 4)
        While (StrComp(cell.Value(), STREND, CompareMethod.Text)) <> 0
            UpdateProgressIndicator()
            strICComp = cell.Value()
            If (Len(strICComp)) > 0 Then
                iIndex = iIndex + 1
            End If
            iRowCount = iRowCount + 1
            cell = wksheet.Cells(iRowCount, 4)
        End While

        ' ReDim takes the upper bound, so 5 entries give indices 0 to 5 and the last stays
        ' Nothing.
        ReDim ArrICComp(iIndex)

        iIndex = 0
        iRowCount = 10
        cell = wksheet.Cells(iRowCount, 4)
        While (StrComp(cell.Value(), STREND, CompareMethod.Text)) <> 0
            UpdateProgressIndicator()
            strICComp = cell.Value()
            If (Len(strICComp)) > 0 Then
                ArrICComp(iIndex) = strICComp
                iIndex = iIndex + 1
            End If
            iRowCount = iRowCount + 1
            cell = wksheet.Cells(iRowCount, 4)
        End While
        wkBook.Close()
        wksheet = Nothing
        wkBook = Nothing
        cell = Nothing

        Exit Sub

ErrorGettingIcarusCompList:
        g_bErrorFlag = True
        g_strErrorMsg = "Compile Terminated: Error in processing CODEMENU:UserAttributesCust_Rules.xlsx" + vbCrLf

        ' blnCodeMenuFileOpen is set only after Open succeeds, so a failed Open skips the Close.
        If blnCodeMenuFileOpen Then
            wkBook.Close()
        End If
        wksheet = Nothing
        wkBook = Nothing
        cell = Nothing
    End Sub

    ''' <summary>
    ''' Loads the SPREAD sheet of the rules workbook into ArrSpreadXRef. For each non-blank column 4
    ''' row, from row 10 to the end marker, sheet columns 4, 5 and 6 go to array columns 1, 2 and 3,
    ''' and array column 0 is left Nothing. AddToSpreadsheet matches object names against column 1,
    ''' writes to the object named in column 2 and uses column 3 as a number.
    ''' </summary>
    Public Sub GetIcarusSpreadsheetXRef(ByRef strPath As String)
        Dim iRowCount As Integer
        Dim iIndex As Integer
        Dim cell As Microsoft.Office.Interop.Excel.Range
        Dim strSlotName As String
        Dim strNewNumber As String
        Dim strRowNumber As String
        Dim blnExcelIsOpen As Boolean = False
        Dim blnCodeMenuFileOpen As Boolean = False

        UpdateProgressIndicator()

        On Error GoTo ErrorGettingSpreadsheetXRef

        Dim strCustUserAttributesRules As String
        strCustUserAttributesRules = strPath & "\UserAttributesCust_Rules.xlsx"

        Dim strSpreadXRefSheetName As String
        strSpreadXRefSheetName = "SPREAD"

        blnExcelIsOpen = True
        Dim wkBook As Microsoft.Office.Interop.Excel.Workbook = m_App.Workbooks.Open(strCustUserAttributesRules)
        blnCodeMenuFileOpen = True

        Dim wksheet As Microsoft.Office.Interop.Excel.Worksheet
        wksheet = wkBook.Worksheets(strSpreadXRefSheetName)

        iRowCount = 10
        iIndex = 0

        cell = wksheet.Cells(iRowCount, 4)

        While (StrComp(cell.Value(), STREND, CompareMethod.Text)) <> 0
            UpdateProgressIndicator()

            strSlotName = cell.Value()
            If (Len(strSlotName)) > 0 Then
                iIndex = iIndex + 1
            End If

            iRowCount = iRowCount + 1
            cell = wksheet.Cells(iRowCount, 4)
        End While

        ' Like the other arrays, this gives the count plus one rows, with indices 0 to 3 in each
        ' row.
        ReDim ArrSpreadXRef(iIndex, 3)

        iIndex = 0
        iRowCount = 10

        cell = wksheet.Cells(iRowCount, 4)

        While (StrComp(cell.Value(), STREND, CompareMethod.Text)) <> 0
            UpdateProgressIndicator()

            strSlotName = cell.Value()
            cell = wksheet.Cells(iRowCount, 5)
            strNewNumber = cell.Value()
            cell = wksheet.Cells(iRowCount, 6)
            strRowNumber = cell.Value()

            ' The count pass and this fill pass both key on column 4, so iIndex never passes the
            ' array's upper bound.
            If (Len(strSlotName)) > 0 Then
                ArrSpreadXRef(iIndex, 1) = strSlotName
                ArrSpreadXRef(iIndex, 2) = strNewNumber
                ArrSpreadXRef(iIndex, 3) = strRowNumber
                iIndex = iIndex + 1
            End If

            iRowCount = iRowCount + 1
            cell = wksheet.Cells(iRowCount, 4)
        End While

        wkBook.Close()

        wksheet = Nothing
        wkBook = Nothing
        cell = Nothing

        Exit Sub

ErrorGettingSpreadsheetXRef:
        g_bErrorFlag = True
        g_strErrorMsg = "Compile Terminated: Error in processing SPREAD:UserAttributesCust_Rules.xlsx" + vbCrLf

        If blnCodeMenuFileOpen Then
            wkBook.Close()
        End If

        wksheet = Nothing
        wkBook = Nothing
        cell = Nothing
    End Sub
    ''' <summary>
    ''' Advances the shared step counter and moves the bar by one. The maximum is reset to 5000 on
    ''' each call. Once the count reaches it, the maximum is raised to the count plus 2 so that
    ''' Value never exceeds Maximum, which a ProgressBar rejects. Example: step 5000 sets Maximum to
    ''' 5002 and Value to 5000.
    ''' </summary>
    Public Sub UpdateProgressIndicator()
        stepvalue += 1
        frmUsrAttrib.CompileProgressBar.Maximum = 5000
        If stepvalue < frmUsrAttrib.CompileProgressBar.Maximum Then
            frmUsrAttrib.CompileProgressBar.Increment(1) 'Indicates progress.
            frmUsrAttrib.CompileProgressBar.Value = stepvalue
        Else
            frmUsrAttrib.CompileProgressBar.Maximum = stepvalue + 2
            frmUsrAttrib.CompileProgressBar.Value = stepvalue
        End If
    End Sub

    ''' <summary>
    ''' Copies one written slot to every object cross-referenced to strObjectName in ArrSpreadXRef.
    ''' GetIcarusSpreadsheetXRef must have filled that array, since UBound here runs before the
    ''' error handler is set. Matching rows are gathered first, and rows with a blank target object
    ''' or number are skipped. For each remaining row, the Row Num property in the encoded value is
    ''' rewritten before the value is written to the target object under the same slot name.
    ''' </summary>
    Public Sub AddToSpreadsheet(ByRef strObjectName As String, ByRef strSlotName As String, ByRef strSlotValue As String)
        Dim i, iXRefEnd, iOldIntAttributeVal, iNewValue As Integer
        Dim col As New Collection
        Dim strHyspreadAttrib As String
        Dim strHyspreadAttribNum As String
        Dim strSplitStringField() As String
        Dim strValueToWriteToBackup As String
        Dim jj, iStrIndex, iSplitTotal As Integer

        iXRefEnd = UBound(ArrSpreadXRef)

        On Error GoTo ErrorAddingToSpreadsheet

        'Get Each Row When Object Name Matches
        For i = 0 To iXRefEnd
            ' Case-insensitive match on array column 1; Collection indices are 1-based, hence the
            ' loop from 1 to Count below.
            If StrComp(strObjectName, ArrSpreadXRef(i, 1), CompareMethod.Text) = 0 Then
                col.Add(i)
            End If
        Next
        If col.Count <= 0 Then
            Return
        End If

        'Add All Of Those Slots To The Spreadsheet
        For iStrIndex = 1 To col.Count

            'Get Column # & Row # To Add In Hyspread
            i = col(iStrIndex)
            strHyspreadAttrib = ArrSpreadXRef(i, 2)
            strHyspreadAttribNum = ArrSpreadXRef(i, 3)
            If StrComp(strHyspreadAttribNum, "", CompareMethod.Text) = 0 Then
                GoTo SkipThisSlot
            End If
            If StrComp(strHyspreadAttrib, "", CompareMethod.Text) = 0 Then
                GoTo SkipThisSlot
            End If

            strValueToWriteToBackup = ""
            'Get New Number for Row Num if applicable
            strSplitStringField = Split(strSlotValue, "#$!$#", -1, CompareMethod.Text)
            iSplitTotal = UBound(strSplitStringField)

            For jj = 0 To iSplitTotal
                ' InStr returns a position, and any non-zero position counts as True.
                If InStr(strSplitStringField(jj), "Row Num") Then
                    iOldIntAttributeVal = 0
                    Dim strRowNumField() As String
                    ' Splitting on the N-typed separator leaves the property name in element 0 and
                    ' the number text in element 1.
                    strRowNumField = Split(strSplitStringField(jj), "#@!@#_$T$_N", -1, CompareMethod.Text)
                    If (IsNumeric(strHyspreadAttribNum) And IsNumeric(strRowNumField(1))) Then
                        iOldIntAttributeVal = strHyspreadAttribNum
                        iNewValue = strRowNumField(1)
                    End If
                    ' Combines the numbers as new value times 1000 plus the cross-reference
                    ' number. Example: Row Num#@!@#_$T$_N5 with column 3 holding 12 gives 5012,
                    ' written back as Row Num#@!@#_$T$_N 5012, because Str puts a leading space
                    ' before positive numbers.
                    iNewValue = iNewValue * 1000 + iOldIntAttributeVal
                    strSplitStringField(jj) = strRowNumField(0) + "#@!@#_$T$_N" + Str(iNewValue)
                End If

                ' Rejoins the fields with the same separator, so the properties keep their
                ' original order.
                If StrComp(strValueToWriteToBackup, "", CompareMethod.Text) = 0 Then
                    strValueToWriteToBackup = strSplitStringField(jj)
                Else
                    strValueToWriteToBackup = strValueToWriteToBackup + "#$!$#" + strSplitStringField(jj)
                End If
            Next

            'Put It The Backup
            Dim strUnitID As String = Nothing
            ' Writes to the object named in array column 2, not to strObjectName.
            If CreateD0.LU_WriteSlotValue(strHyspreadAttrib, strSlotName, strValueToWriteToBackup, strUnitID) = 0 Then
                'Procees after each slot value is written
            End If
SkipThisSlot:
        Next
        Exit Sub

' Any error sets the flag and drops the remaining cross-referenced writes for this slot.
ErrorAddingToSpreadsheet:
        g_bErrorFlag = True
        g_strErrorMsg = "Compile Terminated: Error in processing UserAttributesCust.xlsm" + vbCrLf
        Exit Sub
    End Sub
    ''' <summary>
    ''' Checks the four attribute arrays for repeated internal names, new numbers and row numbers,
    ''' and collects each hit as a row naming the sheet row, component and problem. If any hits
    ''' exist, it shows them and sets the error flag so CreateFile stops before writing files. Each
    ''' pair of filled rows is compared once, with i below j, and the later row or the Specific row
    ''' is the one reported.
    ''' </summary>
    Public Sub CheckDuplicateValues()
        Dim i, u, j, k As Integer
        Dim strRowNumber, strObjectName As String

        Dim DT As New DataTable("User Attribute File Errors")
        ' Create three typed columns in the DataTable.
        DT.Columns.Add("Spreadsheet Row Number", GetType(String))
        DT.Columns.Add("Object Name", GetType(String))
        DT.Columns.Add("Error Description", GetType(String))

        i = 0
        ' Length counts all elements, so dividing by 7 columns gives the row count: 4 rows hold 28
        ' elements, giving 4 and a u of 3. Rows left Nothing are skipped by the column 1 check.
        j = Arr_IP_SpecificComp.Length / 7

        'Check Duplicate Values Of Integer Attribute Between Objects (Specific Comp)
        'IP
        u = j - 1
        For i = 0 To u
            strRowNumber = ""
            strObjectName = ""
            If Arr_IP_SpecificComp(i, 1) IsNot Nothing Then
                For j = (i + 1) To (u)
                    If Arr_IP_SpecificComp(j, 1) IsNot Nothing Then
                        strRowNumber = Arr_IP_SpecificComp(j, 5)
                        strObjectName = Arr_IP_SpecificComp(j, 0)

                        ' Within the Specific arrays, a match counts only when the component in
                        ' column 0 is also the same. The report shows the later row (j).
                        If Arr_IP_SpecificComp(j, 1) = Arr_IP_SpecificComp(i, 1) Then
                            If Arr_IP_SpecificComp(j, 0) = Arr_IP_SpecificComp(i, 0) Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Internal Name")
                            End If
                        End If
                        ' Blank cells read as Nothing and compare equal to each other, so two rows
                        ' of the same component with no New Number are also reported.
                        If Arr_IP_SpecificComp(j, 3) = Arr_IP_SpecificComp(i, 3) Then
                            If Arr_IP_SpecificComp(j, 0) = Arr_IP_SpecificComp(i, 0) Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate New Number")
                            End If
                        End If
                        If Arr_IP_SpecificComp(j, 4) = Arr_IP_SpecificComp(i, 4) Then
                            If Arr_IP_SpecificComp(j, 0) = Arr_IP_SpecificComp(i, 0) Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Row Number")
                            End If
                        End If
                    End If
                Next
            End If
        Next

        'NEW VERSION DOES NOT ALLOW DUPLICATES ACCORDING TO UNIT TYPE!
        '   THIS CODE IS ACCORDINGLY EDITED!
        ''Check Duplicate Values Of Integer Attribute Between Objects (Specific Comp)
        'MET
        i = 0
        j = Arr_MET_SpecificComp.Length / 7
        u = j - 1

        For i = 0 To u
            strRowNumber = ""
            strObjectName = ""
            If Arr_MET_SpecificComp(i, 1) IsNot Nothing Then
                For j = (i + 1) To (u)
                    If Arr_MET_SpecificComp(j, 1) IsNot Nothing Then
                        strRowNumber = Arr_MET_SpecificComp(j, 5)
                        strObjectName = Arr_MET_SpecificComp(j, 0)

                        If Arr_MET_SpecificComp(j, 1) = Arr_MET_SpecificComp(i, 1) Then
                            If Arr_MET_SpecificComp(j, 0) = Arr_MET_SpecificComp(i, 0) Then
                                ' MET checks skip pairs where either row has basis BOTH; a BOTH
                                ' row is also in the IP array, where the same pair is checked
                                ' without this filter.
                                If Arr_MET_SpecificComp(i, 6) <> "BOTH" And Arr_MET_SpecificComp(j, 6) <> "BOTH" Then
                                    DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Internal Name")

                                End If
                            End If
                        End If
                        If Arr_MET_SpecificComp(j, 3) = Arr_MET_SpecificComp(i, 3) Then
                            If Arr_MET_SpecificComp(j, 0) = Arr_MET_SpecificComp(i, 0) Then
                                If Arr_MET_SpecificComp(i, 6) <> "BOTH" And Arr_MET_SpecificComp(j, 6) <> "BOTH" Then
                                    DT.Rows.Add(strRowNumber, strObjectName, "Duplicate New Number")
                                End If
                            End If
                        End If
                        If Arr_MET_SpecificComp(j, 4) = Arr_MET_SpecificComp(i, 4) Then
                            If Arr_MET_SpecificComp(j, 0) = Arr_MET_SpecificComp(i, 0) Then
                                If Arr_MET_SpecificComp(i, 6) <> "BOTH" And Arr_MET_SpecificComp(j, 6) <> "BOTH" Then
                                    DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Row Number")
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Next


        'Check Duplicate Values Of Integer Attribute Across Objects (All Comp Vs Specific Comp)
        'IP
        i = 0
        j = Arr_IP_AllComp.Length / 7
        u = j - 1
        ' All-component rows apply to every component, so here the component column is not
        ' compared: any two All rows with the same value are reported.
        For i = 0 To u
            strRowNumber = ""
            strObjectName = ""
            If Arr_IP_AllComp(i, 1) IsNot Nothing Then
                For j = (i + 1) To (u)
                    If Arr_IP_AllComp(j, 1) IsNot Nothing Then
                        strRowNumber = Arr_IP_AllComp(j, 5)
                        strObjectName = Arr_IP_AllComp(j, 0)

                        If Arr_IP_AllComp(j, 1) = Arr_IP_AllComp(i, 1) Then
                            DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Internal Name")
                        End If
                        If Arr_IP_AllComp(j, 3) = Arr_IP_AllComp(i, 3) Then
                            DT.Rows.Add(strRowNumber, strObjectName, "Duplicate New Number")
                        End If
                        If Arr_IP_AllComp(j, 4) = Arr_IP_AllComp(i, 4) Then
                            DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Row Number")
                        End If
                    End If
                Next

                'Check Against Specific Comp
                For k = 0 To (Arr_IP_SpecificComp.Length / 7) - 1
                    If Arr_IP_SpecificComp(k, 1) IsNot Nothing Then
                        strRowNumber = Arr_IP_SpecificComp(k, 5)
                        strObjectName = Arr_IP_SpecificComp(k, 0)

                        If Arr_IP_AllComp(i, 1) = Arr_IP_SpecificComp(k, 1) Then
                            DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Internal Name")
                        End If
                        If Arr_IP_AllComp(i, 3) = Arr_IP_SpecificComp(k, 3) Then
                            DT.Rows.Add(strRowNumber, strObjectName, "Duplicate New Number")
                        End If
                        If Arr_IP_AllComp(i, 4) = Arr_IP_SpecificComp(k, 4) Then
                            DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Row Number")
                        End If
                    End If
                Next
            End If
        Next


        'Check Duplicate Values Of Integer Attribute Across Objects (All Comp Vs Specific Comp)
        'MET
        i = 0
        j = Arr_MET_AllComp.Length / 7
        u = j - 1
        For i = 0 To u
            strRowNumber = ""
            strObjectName = ""
            If Arr_MET_AllComp(i, 1) IsNot Nothing Then
                For j = (i + 1) To (u)
                    If Arr_MET_AllComp(j, 1) IsNot Nothing Then
                        strRowNumber = Arr_MET_AllComp(j, 5)
                        strObjectName = Arr_MET_AllComp(j, 0)

                        If Arr_MET_AllComp(j, 1) = Arr_MET_AllComp(i, 1) Then
                            ' Same BOTH exclusion as the MET Specific check, applied to both rows
                            ' of the pair.
                            If Arr_MET_AllComp(i, 6) <> "BOTH" And Arr_MET_AllComp(j, 6) <> "BOTH" Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Internal Name")
                            End If
                        End If
                        If Arr_MET_AllComp(j, 3) = Arr_MET_AllComp(i, 3) Then
                            If Arr_MET_AllComp(i, 6) <> "BOTH" And Arr_MET_AllComp(j, 6) <> "BOTH" Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate New Number")
                            End If
                        End If
                        If Arr_MET_AllComp(j, 4) = Arr_MET_AllComp(i, 4) Then
                            If Arr_MET_AllComp(i, 6) <> "BOTH" And Arr_MET_AllComp(j, 6) <> "BOTH" Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Row Number")
                            End If
                        End If
                    End If
                Next

                'Check Against Specific Comp
                'MET
                For k = 0 To (Arr_MET_SpecificComp.Length / 7) - 1
                    If Arr_MET_SpecificComp(k, 1) IsNot Nothing Then
                        strRowNumber = Arr_MET_SpecificComp(k, 5)
                        strObjectName = Arr_MET_SpecificComp(k, 0)

                        If Arr_MET_AllComp(i, 1) = Arr_MET_SpecificComp(k, 1) Then
                            If Arr_MET_AllComp(i, 6) <> "BOTH" And Arr_MET_SpecificComp(k, 6) <> "BOTH" Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Internal Name")
                            End If
                        End If
                        If Arr_MET_AllComp(i, 3) = Arr_MET_SpecificComp(k, 3) Then
                            If Arr_MET_AllComp(i, 6) <> "BOTH" And Arr_MET_SpecificComp(k, 6) <> "BOTH" Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate New Number")
                            End If
                        End If
                        If Arr_MET_AllComp(i, 4) = Arr_MET_SpecificComp(k, 4) Then
                            If Arr_MET_AllComp(i, 6) <> "BOTH" And Arr_MET_SpecificComp(k, 6) <> "BOTH" Then
                                DT.Rows.Add(strRowNumber, strObjectName, "Duplicate Row Number")
                            End If
                        End If
                    End If
                Next
            End If
        Next

        Using New UserAttribErrors()
            ' Simple DataBindings
            If DT.Rows.Count > 0 Then
                UserAttribErrors.UserAttribErrorForm.DataSource = DT
                UserAttribErrors.Show()
                ' Leaving the Using block through GoTo still disposes the instance the Using
                ' statement created.
                GoTo ErrorFound
            End If

        End Using
        Exit Sub

ErrorFound:
        ' Setting the flag here makes CreateFile stop after GetUserAttributes returns, so no D0
        ' files are written.
        g_bErrorFlag = True
        g_strErrorMsg = "Compile Terminated: Error in processing UserAttributesCust.xlsm" + vbCrLf
    End Sub
End Module
