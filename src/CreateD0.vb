' Exposes functions exported by LnkUtil.dll to the rest of the program, each bound through its
' Alias to an export ordinal rather than a name, so the ordinal alone decides which routine a call
' reaches.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Module CreateD0
    Public Declare Function LU_Initialize Lib "LnkUtil.dll" Alias "#1" (ByVal pszProductName As String, ByVal nInitDB As Integer) As Integer
    Public Declare Function LU_Terminate Lib "LnkUtil.dll" Alias "#2" () As Integer
    Public Declare Function LU_CreateObjectFile Lib "LnkUtil.dll" Alias "#4" (ByVal pszFileName As String) As Integer
    ''' <summary>
    ''' Only the units argument carries an explicit LPStr attribute, which matches the Ansi string
    ''' marshalling that Declare already gives the other string parameters.
    ''' </summary>
    Public Declare Function LU_WriteSlotValue Lib "LnkUtil.dll" Alias "#5" (ByVal pszObjectName As String, ByVal pszSlotName As String, ByVal pszSlotValue As String, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> ByVal pszSlotUnits As String) As Integer
    Public Declare Function LU_CreateObject Lib "LnkUtil.dll" Alias "#3" (ByVal pszObjectName As String, ByVal pszParentObjName As String) As Integer
    Public Declare Function WriteListofSlots Lib "LnkUtil.dll" Alias "#7" (ByVal pszObjectName As String, ByVal pszSlotList As String) As Integer
    Public Declare Function WriteSlotListValue Lib "LnkUtil.dll" Alias "#6" (ByVal pszObjectName As String, ByVal pszSlotName As String, ByVal pszValueList As String) As Integer
    Public Declare Function LU_SaveObjectFile Lib "LnkUtil.dll" Alias "#10" () As Integer
End Module
