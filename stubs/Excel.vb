' Stand-in for Excel's interop assembly, which no registry serves and which needs Excel itself.
' It reads .xlsx and .xlsm files through ExcelDataReader and keeps Excel's rules: rows and
' columns count from 1, numbers come back as Double, an empty cell as Nothing, and a missing
' file or sheet throws.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelDataReader

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' A row or column index below 1 throws an index exception from the list or array here, where
    ''' Excel raises a COMException.
    ''' </summary>
    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks()

        ''' <summary>
        ''' Does nothing in this stub, while Excel's Quit closes the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(ByVal Filename As String) As Workbook
            Dim sheets As New Dictionary(Of String, Worksheet)(StringComparer.OrdinalIgnoreCase)
            Using stream As New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim rows As New List(Of Object())
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As Object
                            For i As Integer = 0 To reader.FieldCount - 1
                                values(i) = reader.GetValue(i)
                            Next
                            rows.Add(values)
                        End While
                        sheets(reader.Name) = New Worksheet(rows)
                    Loop While reader.NextResult()
                End Using
            End Using
            Return New Workbook(sheets)
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly m_Sheets As Dictionary(Of String, Worksheet)

        Friend Sub New(ByVal sheets As Dictionary(Of String, Worksheet))
            m_Sheets = sheets
        End Sub

        Public ReadOnly Property Worksheets(ByVal Name As String) As Worksheet
            Get
                If Not m_Sheets.ContainsKey(Name) Then
                    Throw New COMException("Sheet not found: " & Name)
                End If
                Return m_Sheets(Name)
            End Get
        End Property

        Public Sub Close()
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly m_Rows As List(Of Object())

        Friend Sub New(ByVal rows As List(Of Object()))
            m_Rows = rows
        End Sub

        Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Get
                Dim value As Object = Nothing
                If RowIndex <= m_Rows.Count AndAlso ColumnIndex <= m_Rows(RowIndex - 1).Length Then
                    value = m_Rows(RowIndex - 1)(ColumnIndex - 1)
                End If
                Return New Range(value)
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly m_Value As Object

        Friend Sub New(ByVal value As Object)
            m_Value = value
        End Sub

        ''' <summary>
        ''' Read-only in this stub, while Excel's Range.Value can also be assigned.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                Return m_Value
            End Get
        End Property
    End Class

End Namespace
