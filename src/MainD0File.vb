Partial Module Main
    ''' <summary>
    ''' Writes one object file: strProcess "IP" takes the Arr_IP_* arrays, "MET" the Arr_MET_*
    ''' arrays. Every CODEMENU component is created and gets every All-components row and its own
    ''' Specific rows; each slot written on a component also goes to AddToSpreadsheet.
    ''' </summary>
    Public Sub CreateUserAttribD0File(ByRef strFileName As String, ByRef strProcess As String)
        Dim Arr_AllComp(,) As String
        Dim Arr_SpecificComp(,) As String
        Dim num_Arr_AllComp As Integer
        Dim iComp As Integer
        Dim irow As Integer
        Dim strObjectName As String
        Dim strSlotName As String
        Dim strSlotValue As String
        Dim strUnitID As String = Nothing

        UpdateProgressIndicator()

        If strProcess = "IP" Then
            Arr_AllComp = Arr_IP_AllComp
            Arr_SpecificComp = Arr_IP_SpecificComp
            num_Arr_AllComp = num_Arr_IP_AllComp
        Else
            Arr_AllComp = Arr_MET_AllComp
            Arr_SpecificComp = Arr_MET_SpecificComp
            num_Arr_AllComp = num_Arr_MET_AllComp
        End If

        If CreateD0.LU_Initialize(gTITLE_USERATTRIB, 0) <> 0 Then
            g_bErrorFlag = True
            g_strErrorMsg = "Compile Terminated: Error in initializing the " & strProcess & " object file" + vbCrLf
            Exit Sub
        End If

        If CreateD0.LU_CreateObjectFile(strFileName) <> 0 Then
            GoTo ErrorCreatingD0File
        End If

        ' The last element of ArrICComp stays Nothing, so the loop stops before it.
        For iComp = 0 To UBound(ArrICComp) - 1
            strObjectName = ArrICComp(iComp)

            UpdateProgressIndicator()

            If CreateD0.LU_CreateObject(strObjectName, "") <> 0 Then
                GoTo ErrorCreatingD0File
            End If

            'Slots that apply to all the components
            For irow = 0 To num_Arr_AllComp - 1
                strSlotName = Arr_AllComp(irow, 1)
                strSlotValue = Arr_AllComp(irow, 2)
                If CreateD0.LU_WriteSlotValue(strObjectName, strSlotName, strSlotValue, strUnitID) = 0 Then
                    AddToSpreadsheet(strObjectName, strSlotName, strSlotValue)
                End If
            Next

            'Slots selected for this component only
            WriteSlotsForICComp(Arr_SpecificComp, strObjectName)
        Next

        If CreateD0.LU_SaveObjectFile() <> 0 Then
            GoTo ErrorCreatingD0File
        End If

        CreateD0.LU_Terminate()
        Exit Sub

ErrorCreatingD0File:
        g_bErrorFlag = True
        g_strErrorMsg = "Compile Terminated: Error in writing the " & strProcess & " object file" + vbCrLf
        CreateD0.LU_Terminate()
    End Sub
End Module
