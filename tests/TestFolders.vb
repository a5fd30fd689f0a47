Imports System.IO
Imports System.IO.Compression
Imports System.Security

''' <summary>
''' A user data folder, a help folder and a source folder for one test, with the workbooks that the
''' program reads written into them, and the reading of the object files it writes.
''' </summary>
Friend Class TestFolders
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID in N format gives each instance its own folder under the temp path.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "UserAttributesTest" & Guid.NewGuid().ToString("N"))
    Public ReadOnly UserData As String = Path.Combine(Root, "userdata")
    Public ReadOnly Help As String = Path.Combine(Root, "help")
    Public ReadOnly Source As String = Path.Combine(Root, "source")

    ''' <summary>
    ''' Only user data and source are created; the help folder reaches the program by path alone.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(UserData)
        Directory.CreateDirectory(Source)
    End Sub

    ''' <summary>
    ''' User data, help, source: the three arguments the program needs to show its form.
    ''' </summary>
    Public ReadOnly Property Args As String()
        Get
            Return {UserData, Help, Source}
        End Get
    End Property

    Public ReadOnly Property Workbook As String
        Get
            Return Path.Combine(UserData, "UserAttributesCust.xlsm")
        End Get
    End Property

    ''' <summary>CODEMENU lists the components; SPREAD ties PUMP to the object "PUMP SHEET", row 12.</summary>
    Public Sub WriteRules(ParamArray components As String())
        ' WriteRules("PUMP", "TANK") gives D10 PUMP, D11 TANK, D12 ###END###.
        Dim codemenu As New Dictionary(Of String, Object)
        For i = 0 To components.Length - 1
            codemenu("D" & (10 + i)) = components(i)
        Next
        codemenu("D" & (10 + components.Length)) = "###END###"
        ' Fixed whatever components are given; 12.0 is a Double, so it is stored as a number cell.
        Dim spread As New Dictionary(Of String, Object) From {{"D10", "PUMP"}, {"E10", "PUMP SHEET"}, {"F10", 12.0}, {"D11", "###END###"}}
        WriteWorkbook(Path.Combine(Source, "UserAttributesCust_Rules.xlsx"), {"CODEMENU", "SPREAD"}, {codemenu, spread})
    End Sub

    ''' <summary>
    ''' Each row from row 11: component, units basis, internal name, New Number, Row Num, and
    ''' optionally a Slot Type.
    ''' </summary>
    Public Sub WriteAttributes(ParamArray rows As Object()())
        Dim cells As New Dictionary(Of String, Object) From {
            {"D10", "Name"}, {"E10", "Slot Type"}, {"H10", "New Number"}, {"K10", "Row Num"}, {"L10", "###END###"}}
        For r = 0 To rows.Length - 1
            For c = 0 To rows(r).Length - 1
                ' An item's position picks its column from BCDHKE, and input row r lands on sheet
                ' row 11 + r; so the second row's Row Num goes to K12, and a sixth item, the Slot
                ' Type, to column E.
                cells("BCDHKE".Substring(c, 1) & (11 + r)) = rows(r)(c)
            Next
        Next
        cells("D" & (11 + rows.Length)) = "###END###"
        WriteWorkbook(Workbook, {"UserAttributes"}, {cells})
    End Sub

    Private Shared Sub WriteWorkbook(file As String, names As String(), sheets As Dictionary(Of String, Object)())
        ' Builds a minimal xlsx package by hand; sheet i becomes worksheets/sheet{i}.xml, linked
        ' through relationship rId{i}.
        Using zip As New ZipArchive(New FileStream(file, FileMode.Create), ZipArchiveMode.Create)
            Dim workbook = "", rels = ""
            For i = 1 To names.Length
                workbook &= $"<sheet name=""{names(i - 1)}"" sheetId=""{i}"" r:id=""rId{i}""/>"
                rels &= $"<Relationship Id=""rId{i}"" Type=""{RelNs}/worksheet"" Target=""worksheets/sheet{i}.xml""/>"
                ' The row number is everything after the first character, which holds because
                ' every reference written here has a one-letter column.
                Dim rows = sheets(i - 1).GroupBy(Function(c) CInt(c.Key.Substring(1))).OrderBy(Function(g) g.Key)
                Add(zip, $"xl/worksheets/sheet{i}.xml", $"<worksheet xmlns=""{MainNs}""><sheetData>" & String.Concat(rows.Select(
                    Function(row) $"<row r=""{row.Key}"">" & String.Concat(row.OrderBy(Function(c) c.Key).Select(Function(c) CellXml(c.Key, c.Value))) & "</row>")) &
                    "</sheetData></worksheet>")
            Next
            Add(zip, "[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/></Types>")
            Add(zip, "_rels/.rels", $"<Relationships xmlns=""{PackageRelNs}""><Relationship Id=""rId1"" Type=""{RelNs}/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
            Add(zip, "xl/workbook.xml", $"<workbook xmlns=""{MainNs}"" xmlns:r=""{RelNs}""><sheets>{workbook}</sheets></workbook>")
            Add(zip, "xl/_rels/workbook.xml.rels", $"<Relationships xmlns=""{PackageRelNs}"">{rels}</Relationships>")
        End Using
    End Sub

    Private Const MainNs = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
    Private Const RelNs = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
    Private Const PackageRelNs = "http://schemas.openxmlformats.org/package/2006/relationships"

    Private Shared Function CellXml(ref As String, value As Object) As String
        ' Strings become escaped inline strings, so "real >0" is stored as "real &gt;0" and reads
        ' back unchanged.
        If TypeOf value Is Double Then Return $"<c r=""{ref}""><v>{value}</v></c>"
        Return $"<c r=""{ref}"" t=""inlineStr""><is><t>{SecurityElement.Escape(CStr(value))}</t></is></c>"
    End Function

    Private Shared Sub Add(zip As ZipArchive, name As String, xml As String)
        ' Each entry is closed before the next is created, as a ZipArchive in Create mode allows
        ' one open entry at a time.
        Using writer As New StreamWriter(zip.CreateEntry(name).Open())
            writer.Write(xml)
        End Using
    End Sub

    ''' <summary>The object file's slots as "object: slot = value", one an item.</summary>
    Public Function Slots(fileName As String) As List(Of String)
        ' "OBJECT PUMP" followed by "  SLOT PUMP_IP = x" gives "PUMP: PUMP_IP = x". A missing file
        ' throws from File.ReadAllLines.
        Dim result As New List(Of String)
        Dim current = ""
        For Each line In File.ReadAllLines(Path.Combine(UserData, fileName))
            If line.StartsWith("OBJECT ") Then current = line.Substring(7)
            If line.StartsWith("  SLOT ") Then result.Add(current & ": " & line.Substring(7))
        Next
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Removes the root recursively, object files the program wrote included.
        Directory.Delete(Root, True)
    End Sub
End Class
