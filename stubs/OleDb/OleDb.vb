Imports System.IO
Imports System.Text.RegularExpressions
Imports ExcelDataReader

' Stand-in for the ACE OLE DB provider (System.Data.OleDb with Microsoft.ACE.OLEDB.12.0), which
' Mono lacks. Compiled into the program on a machine that is not Windows; a source type wins over
' the framework's, so the program's calls stay as written. It reads .xls and .xlsx with
' ExcelDataReader and serves what the program asks: GetSchema("Tables"), SELECT * FROM [Sheet$],
' a range [Sheet$B4:Z1000], a column list with [x] as [y] aliases, HDR=Yes/No and IMEX=1.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Plik As String
        Friend ReadOnly Naglowki As Boolean
        Friend ReadOnly Tekst As Boolean
        Friend Arkusze As List(Of KeyValuePair(Of String, List(Of Object())))

        Public Sub New(polaczenie As String)
            Plik = Regex.Match(polaczenie, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value.Trim
            Naglowki = Not Regex.IsMatch(polaczenie, "HDR\s*=\s*No", RegexOptions.IgnoreCase)
            Tekst = Regex.IsMatch(polaczenie, "IMEX\s*=\s*1", RegexOptions.IgnoreCase)
        End Sub

        ''' <summary>Reads the workbook's sheets, each row as its cells' values.</summary>
        Public Sub Open()
            Arkusze = New List(Of KeyValuePair(Of String, List(Of Object())))
            Using strumien = File.Open(Plik, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), czytnik = ExcelReaderFactory.CreateReader(strumien)
                Do
                    Dim wiersze As New List(Of Object())
                    While czytnik.Read
                        Dim wiersz(czytnik.FieldCount - 1) As Object
                        For i = 0 To czytnik.FieldCount - 1
                            wiersz(i) = czytnik.GetValue(i)
                        Next
                        wiersze.Add(wiersz)
                    End While
                    Arkusze.Add(New KeyValuePair(Of String, List(Of Object()))(czytnik.Name, wiersze))
                Loop While czytnik.NextResult
            End Using
        End Sub

        ''' <summary>
        ''' Empty, as is Dispose. Open has already closed the file and the sheets it read stay
        ''' loaded, so later queries still work. The real Close ends the connection.
        ''' </summary>
        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>The sheets as ACE lists them, by name: "Name$", or "'Name with space$'".</summary>
        Public Function GetSchema(kolekcja As String) As DataTable
            ' The collection name is not read. The table holds TABLE_NAME only, where the real
            ' GetSchema("Tables") also returns columns such as TABLE_SCHEMA and TABLE_TYPE.
            Dim tabele As New DataTable
            tabele.Columns.Add("TABLE_NAME")
            For Each nazwa In Arkusze.Select(Function(a) a.Key).OrderBy(Function(n) n, StringComparer.OrdinalIgnoreCase)
                tabele.Rows.Add(If(Regex.IsMatch(nazwa, "[^\w]"), "'" & nazwa & "$'", nazwa & "$"))
            Next
            Return tabele
        End Function

        ''' <summary>The result of "SELECT columns FROM [Sheet$range]".</summary>
        Friend Function Wykonaj(zapytanie As String) As DataTable
            If Arkusze Is Nothing Then Open()
            Dim m = Regex.Match(zapytanie, "^\s*SELECT\s+(.*?)\s+FROM\s+\[(.*)\]\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Throw New InvalidOperationException("Błąd składni zapytania: " & zapytanie)
            Dim zrodlo As String = m.Groups(2).Value.Trim("'"c)
            Dim nazwa As String = zrodlo.Substring(0, If(zrodlo.Contains("$"), zrodlo.LastIndexOf("$"), zrodlo.Length))
            Dim zakres As String = zrodlo.Substring(nazwa.Length).TrimStart("$"c)
            Dim arkusz = Arkusze.Find(Function(a) String.Equals(a.Key, nazwa, StringComparison.OrdinalIgnoreCase))
            If arkusz.Key Is Nothing Then Throw New InvalidOperationException("The Microsoft Access database engine could not find the object '" & zrodlo & "'.")

            Dim wiersze As List(Of Object()) = arkusz.Value
            Dim kolumna_od As Integer = 0, wiersz_od As Integer = 0, kolumna_do As Integer = Integer.MaxValue - 1, wiersz_do As Integer = Integer.MaxValue - 1
            Dim z = Regex.Match(zakres, "^([A-Z]+)(\d+):([A-Z]+)(\d+)$", RegexOptions.IgnoreCase)
            If z.Success Then
                kolumna_od = Numer_Kolumny(z.Groups(1).Value) : wiersz_od = CInt(z.Groups(2).Value) - 1
                kolumna_do = Numer_Kolumny(z.Groups(3).Value) : wiersz_do = CInt(z.Groups(4).Value) - 1
            End If
            Dim szerokosc As Integer = Math.Max(0, Math.Min(kolumna_do + 1, If(wiersze.Count = 0, 0, wiersze.Max(Function(w) w.Length))) - kolumna_od)
            Dim komorki = wiersze.Skip(wiersz_od).Take(Math.Max(0, Math.Min(wiersz_do + 1, wiersze.Count) - wiersz_od)).Select(Function(w) Enumerable.Range(kolumna_od, szerokosc).Select(Function(i) If(i < w.Length AndAlso Not IsDBNull(w(i)), w(i), Nothing)).ToArray).ToList

            ' Headers: the first row with "." as "#", else F1, F2, ...
            Dim nazwy As New List(Of String)
            For i = 0 To szerokosc - 1
                Dim naglowek As Object = If(Naglowki AndAlso komorki.Count > 0, komorki(0)(i), Nothing)
                If TypeOf naglowek Is Date Then
                    nazwy.Add(CDate(naglowek).ToShortDateString)
                ElseIf naglowek Is Nothing OrElse naglowek.ToString.Trim = "" Then
                    nazwy.Add("F" & (i + 1))
                Else
                    nazwy.Add(naglowek.ToString.Trim.Replace(".", "#"))
                End If
            Next
            If Naglowki AndAlso komorki.Count > 0 Then komorki.RemoveAt(0)
            komorki.RemoveAll(Function(w) w.All(Function(c) c Is Nothing OrElse c.ToString.Trim = ""))

            ' A column of numbers is Double, of dates DateTime, any other text; IMEX=1 reads all as text.
            Dim wynik As New DataTable
            ' ACE guesses a column's type from its first rows and, without IMEX=1, returns the
            ' minority-type cells of a mixed column as null. Here a column is Double or DateTime
            ' only when every non-empty cell is, else String, so no value is lost.
            For i = 0 To szerokosc - 1
                Dim wartosci = komorki.Select(Function(w) w(i)).Where(Function(c) c IsNot Nothing).ToList
                Dim typ As Type = GetType(String)
                If Not Tekst AndAlso wartosci.Count > 0 AndAlso wartosci.All(Function(c) TypeOf c Is Double) Then typ = GetType(Double)
                If Not Tekst AndAlso wartosci.Count > 0 AndAlso wartosci.All(Function(c) TypeOf c Is Date) Then typ = GetType(Date)
                wynik.Columns.Add(nazwy(i), typ)
            Next
            For Each w In komorki
                wynik.Rows.Add(w.Select(Function(c, i) If(c Is Nothing, DBNull.Value, If(wynik.Columns(i).DataType Is GetType(String), Convert.ToString(c), c))).ToArray)
            Next
            Return Kolumny(wynik, m.Groups(1).Value)
        End Function

        ''' <summary>The column list: *, [x], [x] as [y]; a missing column throws, as ACE does.</summary>
        Private Function Kolumny(tabela As DataTable, lista As String) As DataTable
            Dim wynik As New DataTable
            For Each pozycja In lista.Split(","c).Select(Function(p) p.Trim)
                If pozycja = "*" Then
                    For Each c As DataColumn In tabela.Columns
                        wynik.Columns.Add(c.ColumnName, c.DataType)
                    Next
                    Continue For
                End If
                Dim k = Regex.Match(pozycja, "^\[(.+?)\](?:\s+as\s+\[(.+?)\])?$", RegexOptions.IgnoreCase)
                If Not k.Success OrElse Not tabela.Columns.Contains(k.Groups(1).Value) Then Throw New InvalidOperationException("No value given for one or more required parameters. (" & pozycja & ")")
                Dim nazwa As String = If(k.Groups(2).Success, k.Groups(2).Value, k.Groups(1).Value)
                If Not wynik.Columns.Contains(nazwa) Then wynik.Columns.Add(nazwa, tabela.Columns(k.Groups(1).Value).DataType)
                wynik.Columns(nazwa).Caption = k.Groups(1).Value
            Next
            For Each r As DataRow In tabela.Rows
                wynik.Rows.Add(wynik.Columns.Cast(Of DataColumn).Select(Function(c) r(c.Caption)).ToArray)
            Next
            Return wynik
        End Function

        Private Shared Function Numer_Kolumny(litery As String) As Integer
            Dim numer As Integer = 0
            For Each c In litery.ToUpper
                numer = numer * 26 + (AscW(c) - AscW("A"c) + 1)
            Next
            Return numer - 1
        End Function
    End Class

    ''' <summary>
    ''' Holds only the text and the connection, with none of the real class's Execute methods or
    ''' parameters; a query runs only through OleDbDataAdapter.Fill.
    ''' </summary>
    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection

        Public Sub New()
        End Sub

        Public Sub New(zapytanie As String, polaczenie As OleDbConnection)
            CommandText = zapytanie
            Connection = polaczenie
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly Polecenie As OleDbCommand

        Public Sub New(polecenie As OleDbCommand)
            Me.Polecenie = polecenie
        End Sub

        Public Sub New(zapytanie As String, polaczenie As String)
            Polecenie = New OleDbCommand(zapytanie, New OleDbConnection(polaczenie))
        End Sub

        Public Function Fill(tabela As DataTable) As Integer
            tabela.Merge(Polecenie.Connection.Wykonaj(Polecenie.CommandText))
            ' Counts every row of the table after the merge, where the real Fill returns the rows
            ' it added, so they differ when the table already held rows.
            Return tabela.Rows.Count
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
