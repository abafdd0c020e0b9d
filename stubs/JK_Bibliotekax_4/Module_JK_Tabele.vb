Imports System.Configuration
Imports System.Text.RegularExpressions
Imports Npgsql

' Stand-in for the maker's library JK_Bibliotekax_4: the companies and the database calls.
' The ERP's SQL Server database is stood in by PostgreSQL; each <connectionStrings> entry of the
' program's config with providerName "Npgsql" is a company. The program's T-SQL passes through
' Tlumacz_TSQL, a small translation into PostgreSQL.
Public Module Module_JK_Tabele

    ''' <summary>The connection string of the current company.</summary>
    Public Polaczenie As String = ""

    Friend Function Firmy() As List(Of ConnectionStringSettings)
        Return ConfigurationManager.ConnectionStrings.Cast(Of ConnectionStringSettings).Where(Function(c) c.ProviderName = "Npgsql").ToList
    End Function

    ''' <summary>Makes the named company the current one and remembers it.</summary>
    Friend Sub Ustaw_Firme(nazwa As String)
        Dim firma = Firmy.Find(Function(c) c.Name = nazwa)
        If firma Is Nothing Then Exit Sub
        Polaczenie = firma.ConnectionString
        Rejestr_Zapisz("Firma", nazwa, False)
    End Sub

    ''' <summary>Opens the current company's database (the remembered one, else the first) and leaves True or False in the window's Tag.</summary>
    Public Sub Ustal_Connection(okno As Form, _flaga1 As Boolean, _moduly As String, _flaga2 As Boolean)
        Dim lista = Firmy()
        If Polaczenie = "" AndAlso lista.Count > 0 Then
            Ustaw_Firme(If(lista.Exists(Function(c) c.Name = Rejestr_Odczytaj("Firma")), Rejestr_Odczytaj("Firma"), lista(0).Name))
        End If
        Try
            Using con As New NpgsqlConnection(Polaczenie)
                con.Open()
            End Using
            okno.Tag = True
        Catch ex As Exception
            Console.Error.WriteLine("Brak połączenia z bazą firmy: " & ex.Message)
            okno.Tag = False
        End Try
    End Sub

    ''' <summary>Fills the window's company combo and selects the current company.</summary>
    Public Sub JK_OPT_Wielofirmowosc(okno As Form_Pusta, _flaga As Boolean)
        okno.TSCB_Wielofirmowosc.Items.Clear()
        For Each firma In Firmy()
            okno.TSCB_Wielofirmowosc.Items.Add(firma.Name)
            If firma.ConnectionString = Polaczenie Then okno.TSCB_Wielofirmowosc.SelectedIndex = okno.TSCB_Wielofirmowosc.Items.Count - 1
        Next
    End Sub

    Public Function Tabela_Select(kolumny As String, tabela As String, warunek As String, kolejnosc As String, Optional _flaga As Boolean = False, Optional _limit As Integer = 0) As DataTable
        Dim wynik As New DataTable
        Dim sql As String = "SELECT " & kolumny & " FROM " & tabela & If(warunek.Trim = "", "", " WHERE " & warunek) & If(kolejnosc.Trim = "", "", " ORDER BY " & kolejnosc)
        Try
            Using con As New NpgsqlConnection(Polaczenie), da As New NpgsqlDataAdapter(Tlumacz_TSQL(sql), con)
                da.Fill(wynik)
            End Using
            ' PostgreSQL folds names to lower case: give each column the spelling the query used.
            For Each kolumna As DataColumn In wynik.Columns
                Dim m = Regex.Match(kolumny, "\b" & Regex.Escape(kolumna.ColumnName) & "\b", RegexOptions.IgnoreCase)
                If m.Success Then kolumna.ColumnName = m.Value
            Next
        Catch ex As Exception
            LOG_Zapisz_do_LOGu("Błąd! (Tabela_Select) " & ex.Message & " => " & sql, "", "Ścieżka do plików LOG")
        End Try
        Return wynik
    End Function

    ''' <summary>Inserts a row and returns the value of the return column (the new id), 0 on failure.</summary>
    Public Function Tabela_Insert(tabela As String, kolumny As String, wartosci As String, _kolumna_id As String, kolumna_zwracana As String, Optional _flaga As Boolean = False, Optional _limit As Integer = 0) As Integer
        Dim sql As String = "INSERT INTO " & tabela & " (" & kolumny & ") VALUES (" & wartosci & ") RETURNING " & kolumna_zwracana.Trim
        Try
            Using con As New NpgsqlConnection(Polaczenie), cmd As New NpgsqlCommand(Tlumacz_TSQL(sql), con)
                con.Open()
                Return CInt(cmd.ExecuteScalar)
            End Using
        Catch ex As Exception
            LOG_Zapisz_do_LOGu("Błąd! (Tabela_Insert) " & ex.Message & " => " & sql, "", "Ścieżka do plików LOG")
            Return 0
        End Try
    End Function

    ''' <summary>Runs a command and returns the number of rows it changed, 0 on failure.</summary>
    Public Function Tabela_WykonajPolecenie(sql As String, Optional _flaga As Boolean = False, Optional _limit As Integer = 0) As Integer
        Try
            Return Wykonaj(sql)
        Catch ex As Exception
            LOG_Zapisz_do_LOGu("Błąd! (Tabela_WykonajPolecenie) " & ex.Message & " => " & sql, "", "Ścieżka do plików LOG")
            Return 0
        End Try
    End Function

    ''' <summary>Runs a command; gives the success text, or the failure text when it fails.</summary>
    Public Function Tabela_WykonajPolecenie_Message(sql As String, _flaga As Boolean, tekst_ok As String, tekst_blad As String, _flaga2 As Boolean) As String
        Try
            Wykonaj(sql)
            Return tekst_ok
        Catch ex As Exception
            LOG_Zapisz_do_LOGu("Błąd! (Tabela_WykonajPolecenie_Message) " & ex.Message & " => " & sql, "", "Ścieżka do plików LOG")
            Return tekst_blad
        End Try
    End Function

    Private Function Wykonaj(sql As String) As Integer
        Using con As New NpgsqlConnection(Polaczenie), cmd As New NpgsqlCommand(Tlumacz_TSQL(sql), con)
            con.Open()
            Return cmd.ExecuteNonQuery
        End Using
    End Function

    ''' <summary>The program's T-SQL in PostgreSQL's words.</summary>
    Private Function Tlumacz_TSQL(sql As String) As String
        ' N'...' literals lose the N: in PostgreSQL N' ' is of type character and drops its trailing space.
        sql = String.Concat(Regex.Split(sql, "('(?:[^']|'')*')").Select(Function(s) If(s.StartsWith("'"), s, Regex.Replace(s, "(?<!\w)N$", ""))))
        sql = Zamien_Convert(sql)
        ' exec p a, b  =>  SELECT p(a, b)
        sql = Regex.Replace(sql, "^\s*exec(?:ute)?\s+([\w\.]+)\s*(.*)$", "SELECT $1($2)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        ' SELECT TOP (n) ...  =>  SELECT ... LIMIT n
        Dim top = Regex.Match(sql, "^\s*select\s+top\s*\(?\s*(\d+)\s*\)?", RegexOptions.IgnoreCase)
        If top.Success Then sql = "SELECT " & sql.Substring(top.Length) & " LIMIT " & top.Groups(1).Value
        ' update TOP (n) t set ... where w  =>  at most n rows
        sql = Regex.Replace(sql, "^\s*update\s+top\s*\(?\s*(\d+)\s*\)?\s+([\w\.]+)\s+set\s+(.*?)\s+where\s+(.*)$", "UPDATE $2 SET $3 WHERE ctid IN (SELECT ctid FROM $2 WHERE $4 LIMIT $1)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        ' UPDATE t SET ... FROM t INNER JOIN u ON j WHERE w  =>  UPDATE t SET ... FROM u WHERE j AND w
        sql = Regex.Replace(sql, "^\s*update\s+([\w\.]+)\s+set\s+(.*?)\s+from\s+\1\s+inner\s+join\s+([\w\.]+)\s+on\s+(.*?)\s+where\s+(.*)$", "UPDATE $1 SET $2 FROM $3 WHERE ($4) AND $5", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Return sql
    End Function

    ''' <summary>CONVERT(type, expression[, style])  =>  CAST(expression AS type)</summary>
    Private Function Zamien_Convert(sql As String) As String
        Dim typy As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"datetime", "timestamp"}, {"date", "date"}, {"nvarchar", "varchar"}}
        Do
            Dim m = Regex.Match(sql, "\bconvert\s*\(", RegexOptions.IgnoreCase)
            If Not m.Success Then Return sql
            Dim argumenty As New List(Of String)
            Dim glebokosc As Integer = 0, w_literale As Boolean = False, poczatek As Integer = m.Index + m.Length, i As Integer = poczatek
            Do
                Dim c As Char = sql(i)
                If c = "'"c Then
                    w_literale = Not w_literale
                ElseIf Not w_literale Then
                    If c = "("c Then glebokosc += 1
                    If (c = ","c AndAlso glebokosc = 0) OrElse (c = ")"c AndAlso glebokosc = 0) Then
                        argumenty.Add(sql.Substring(poczatek, i - poczatek).Trim)
                        poczatek = i + 1
                        If c = ")"c Then Exit Do
                    End If
                    If c = ")"c Then glebokosc -= 1
                End If
                i += 1
            Loop
            Dim typ = Regex.Match(argumenty(0), "^(\w+)(.*)$")
            Dim typ_pg = If(typy.ContainsKey(typ.Groups(1).Value), typy(typ.Groups(1).Value), typ.Groups(1).Value) & typ.Groups(2).Value
            sql = sql.Substring(0, m.Index) & "CAST(" & argumenty(1) & " AS " & typ_pg & ")" & sql.Substring(i + 1)
        Loop
    End Function
End Module
