Imports System.IO
Imports System.IO.Compression
Imports System.Security

''' <summary>Writes a small .xlsx for a test: text as inline strings, numbers, and dates (a date before 1900 is a time of day).</summary>
Public Module Skoroszyt

    ''' <summary>A row of cells.</summary>
    Public Function W(ParamArray komorki As Object()) As Object()
        Return komorki
    End Function

    Public Function Arkusz(nazwa As String, ParamArray wiersze As Object()()) As KeyValuePair(Of String, Object()())
        Return New KeyValuePair(Of String, Object()())(nazwa, wiersze)
    End Function

    Public Function Nowy_Skoroszyt(ParamArray arkusze As KeyValuePair(Of String, Object()())()) As String
        Dim sciezka = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".xlsx")
        ' Disposing the archive writes its central directory, so the path is returned only after
        ' End Using, when the file is complete.
        Using zip = ZipFile.Open(sciezka, ZipArchiveMode.Create)
            ' Sheets are numbered from 1 while the array starts at 0, hence arkusze(i - 1)
            ' throughout. The range is enumerated again for each part that lists the sheets.
            Dim n = Enumerable.Range(1, arkusze.Length)
            ' Each sheet part needs its own Override entry. Without one, a reader does not take
            ' the part as a worksheet.
            Wpis(zip, "[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/styles.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.styles+xml""/>" &
                 String.Concat(n.Select(Function(i) "<Override PartName=""/xl/worksheets/sheet" & i & ".xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/>")) & "</Types>")
            Wpis(zip, "_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
            Wpis(zip, "xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets>" &
                 String.Concat(n.Select(Function(i) "<sheet name=""" & SecurityElement.Escape(arkusze(i - 1).Key) & """ sheetId=""" & i & """ r:id=""rId" & i & """/>")) & "</sheets></workbook>")
            ' Sheet relations take ids rId1 to rIdn to match the r:id values in workbook.xml, and
            ' styles gets the separate id rIdS so the two never clash.
            Wpis(zip, "xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                 String.Concat(n.Select(Function(i) "<Relationship Id=""rId" & i & """ Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet" & i & ".xml""/>")) &
                 "<Relationship Id=""rIdS"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/styles"" Target=""styles.xml""/></Relationships>")
            ' Cell formats get indexes in order 0, 1 and 2. A cell's s attribute points at one of
            ' them, with 1 used for dates and 2 for times of day.
            Wpis(zip, "xl/styles.xml", "<styleSheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><cellXfs count=""3""><xf numFmtId=""0""/><xf numFmtId=""14"" applyNumberFormat=""1""/><xf numFmtId=""20"" applyNumberFormat=""1""/></cellXfs></styleSheet>")
            For Each i In n
                Dim dane As New Text.StringBuilder
                For nr = 0 To arkusze(i - 1).Value.Length - 1
                    dane.Append("<row r=""" & (nr + 1) & """>")
                    For k = 0 To arkusze(i - 1).Value(nr).Length - 1
                        ' Column letters are counted on from A, so the fourth cell (k = 3) of the
                        ' second row is D2.
                        Dim adres = ChrW(AscW("A"c) + k) & (nr + 1)
                        Dim c As Object = arkusze(i - 1).Value(nr)(k)
                        ' A Nothing cell writes no c element at all, so a reader sees that cell as
                        ' empty.
                        If c Is Nothing Then Continue For
                        If TypeOf c Is String Then
                            ' Text is written inline rather than into a shared string table.
                            ' Escape replaces <, >, &, quotes and apostrophes, so names such as
                            ' "Urlop tacierzyński" stay valid XML.
                            dane.Append("<c r=""" & adres & """ t=""inlineStr""><is><t>" & SecurityElement.Escape(c) & "</t></is></c>")
                        ElseIf TypeOf c Is Date Then
                            ' OA dates count days from 1899-12-30, so a value on that day is only
                            ' its time fraction, for example 15:30 is about 0.64583. Dates before
                            ' 1900 take style 2 (time), later ones style 1 (date). The invariant
                            ' culture keeps "." as the decimal point.
                            dane.Append("<c r=""" & adres & """ s=""" & If(CDate(c).Year < 1900, 2, 1) & """><v>" & CDate(c).ToOADate.ToString(Globalization.CultureInfo.InvariantCulture) & "</v></c>")
                        Else
                            ' Numbers and any other values go out as plain values with no style.
                            ' The invariant culture gives 2.25, not 2,25.
                            dane.Append("<c r=""" & adres & """><v>" & Convert.ToString(c, Globalization.CultureInfo.InvariantCulture) & "</v></c>")
                        End If
                    Next
                    dane.Append("</row>")
                Next
                Wpis(zip, "xl/worksheets/sheet" & i & ".xml", "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" & dane.ToString & "</sheetData></worksheet>")
            Next
        End Using
        Return sciezka
    End Function

    Private Sub Wpis(zip As ZipArchive, nazwa As String, xml As String)
        Using w As New StreamWriter(zip.CreateEntry(nazwa).Open)
            ' The declaration says UTF-8, which matches StreamWriter's default encoding, so Polish
            ' letters are read back correctly.
            w.Write("<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & xml)
        End Using
    End Sub
End Module
