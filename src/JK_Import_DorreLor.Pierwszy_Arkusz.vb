Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_Komunikat

Partial Public Class JK_Import_DorreLor
    Inherits JK_Bibliotekax_4.Form_Pusta

    ''' <summary>
    ''' The first sheet of the chosen workbook, its first row holding the headers. The Roger RCP
    ''' exports and the summaries are read this way.
    ''' </summary>
    Private Function Wczytaj_Pierwszy_Arkusz() As DataTable
        Dim dt_Excel As New DataTable
        ' HDR=YES turns the first row into column names, so callers can read cells by header text
        ' such as "Nazwisko" or "Data". A missing header then throws when it is read.
        Dim provider As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;HDR=YES';"
        Dim conn As New OleDb.OleDbConnection(provider)
        conn.Open()
        ' The first table that GetSchema lists is the one queried. A workbook with no tables makes
        ' Rows(0) throw, and every caller runs this inside a Try that shows the message and
        ' disables saving.
        Dim v_Arkusz As String = conn.GetSchema("Tables").Rows(0).Item("TABLE_NAME").ToString

        Dim cmd As New OleDb.OleDbCommand("SELECT * FROM [" & v_Arkusz & "]", conn)
        Dim da As New OleDb.OleDbDataAdapter(cmd)
        da.Fill(dt_Excel)
        da.Dispose()
        cmd.Dispose()
        conn.Close()
        conn.Dispose()
        Return dt_Excel
    End Function

    ''' <summary>The employee of a row as the chosen identification builds it, as in the Kadromierz.pl import.</summary>
    Private Function Pracownik_z_Wiersza(row As DataRow) As String
        ' For a row with Nazwisko "A" and Imie "B", RB_Nazwisko gives "A B" and RB_Imie gives "B
        ' A". With neither checked, the Kod column is used instead.
        If RB_Nazwisko.Checked = True Then
            Return row.Item("Nazwisko") & " " & row.Item("Imie")
        ElseIf RB_Imie.Checked = True Then
            Return row.Item("Imie") & " " & row.Item("Nazwisko")
        Else
            Return row.Item("Kod").ToString
        End If
    End Function

    ''' <summary>
    ''' Columns that already exist are skipped. This lets an append reuse a table that an earlier
    ''' load of the same kind built, where a plain Columns.Add would throw on the duplicate name.
    ''' </summary>
    Private Sub Dodaj_Kolumny(dt As DataTable, ParamArray kolumny As String())
        For Each kolumna In kolumny
            If Not dt.Columns.Contains(kolumna) Then dt.Columns.Add(kolumna, Type.GetType("System.String"))
        Next
    End Sub

    ''' <summary>Working-time summaries: a row per employee and period with the columns the save reads.</summary>
    Private Sub Wczytaj_Zestawienia(dt As DataTable, ByRef licznik As Integer)
        Label_Ostatnio.Text = "zestawienia czasu pracy z pliku : " & OpenFileDialog1.FileName
        Try
            Dim dt_Excel As DataTable = Wczytaj_Pierwszy_Arkusz()
            ' Each name must also exist as a header in the sheet, because the loop below reads
            ' every one of them from the source row.
            Dim _kolumny As String() = {"data od", "data do", "praca dni", "praca godziny", "godziny nocne", "praca w swieta", "praca w dni wolne", "nadgodziny 50", "nadgodziny 100"}
            Dodaj_Kolumny(dt, _kolumny)

            For Each row As DataRow In dt_Excel.Rows
                ' licznik is passed ByRef, so Lp continues from the caller's counter when rows are
                ' appended, and the caller keeps the new value.
                licznik = licznik + 1
                Dim _mapowanie As DataRow = dt.NewRow
                _mapowanie("Lp") = licznik
                _mapowanie("pracownik") = row.Item("pracownik").ToString
                ' Every listed column is copied as raw text first. The two date columns are then
                ' overwritten with the parsed yyyy-MM-dd form.
                For Each _kolumna In _kolumny
                    _mapowanie(_kolumna) = row.Item(_kolumna).ToString
                Next
                _mapowanie("data od") = Format(JK_Data_Parse(row.Item("data od").ToString, ""), "yyyy-MM-dd")
                _mapowanie("data do") = Format(JK_Data_Parse(row.Item("data do").ToString, ""), "yyyy-MM-dd")
                dt.Rows.Add(_mapowanie)
                oo()
            Next

        Catch ex As Exception
            ' Rows added before the failing row stay in dt. Only saving is disabled.
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
            Button_Zapisz.Enabled = False
        End Try
    End Sub

    ''' <summary>Roger RCP working time: Nazwisko, Imie, Kod, Data, Od, Do, Strefa.</summary>
    Private Sub Wczytaj_CzasPracy_ROGER(dt As DataTable, ByRef licznik As Integer)
        Label_Ostatnio.Text = "czas pracy z pliku : " & OpenFileDialog1.FileName
        Try
            Dim dt_Excel As DataTable = Wczytaj_Pierwszy_Arkusz()
            Dodaj_Kolumny(dt, "data", "od", "do", "strefa")

            For Each row As DataRow In dt_Excel.Rows
                licznik = licznik + 1
                Dim _mapowanie As DataRow = dt.NewRow
                _mapowanie("Lp") = licznik
                _mapowanie("pracownik") = Pracownik_z_Wiersza(row)
                _mapowanie("data") = Format(JK_Data_Parse(row.Item("Data").ToString, ""), "yyyy-MM-dd")
                ' CDate accepts a time or a full date-time, and Format keeps only the time of day.
                ' A cell that cannot be converted throws and ends the loop through the Catch.
                _mapowanie("od") = Format(CDate(row.Item("Od")), "HH:mm:ss")
                _mapowanie("do") = Format(CDate(row.Item("Do")), "HH:mm:ss")
                _mapowanie("strefa") = row.Item("Strefa").ToString.Trim
                dt.Rows.Add(_mapowanie)
                oo()
            Next

        Catch ex As Exception
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
            Button_Zapisz.Enabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Roger RCP absences: Nazwisko, Imie, Kod, Od, Do, Nazwa_do_importu. The Roger name is mapped
    ''' to the absence acronym by "ROGER - Mapowanie nieobecności", then to its TNB_Nazwa, which the
    ''' save matches.
    ''' </summary>
    Private Sub Wczytaj_Nieobecnosci_ROGER(dt As DataTable, ByRef licznik As Integer)
        Label_Ostatnio.Text = "nieobecności z pliku : " & OpenFileDialog1.FileName
        Try
            ' Maps each active absence acronym, trimmed and matched case-insensitively, to its
            ' name. When two active types share an acronym, the later row overwrites the earlier
            ' one.
            Dim _Nazwy_Typow As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each typ As DataRow In Tabela_Select("TNB_Akronim, TNB_Nazwa", "CDN.TypNieobec", "TNB_Nieaktywny=0", "", False, 0).Rows
                _Nazwy_Typow(typ.Item("TNB_Akronim").ToString.Trim) = typ.Item("TNB_Nazwa").ToString
            Next

            Dim _Mapowanie_Nazw As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            ' The setting holds "#"-separated pairs of the form "import name;acronym". For
            ' example, "A;X#B;Y" maps A to the name of acronym X and B to the name of acronym Y,
            ' provided both acronyms are active.
            For Each _para In JK_Rejestry.Rejestr_Odczytaj("ROGER - Mapowanie nieobecności (kolumna: Nazwa_do_importu) (<1 nieobecność Roger>;<nieobecność Optima>#<2 nieobecność Roger>;<nieobecność Optima>#...", False).ToString.Trim.Split("#")
                ' A pair without ";" or naming an inactive or unknown acronym is dropped. Any
                ' parts after the second field are ignored.
                If _para.Contains(";") AndAlso _Nazwy_Typow.ContainsKey(_para.Split(";")(1).Trim) Then
                    _Mapowanie_Nazw(_para.Split(";")(0).Trim) = _Nazwy_Typow(_para.Split(";")(1).Trim)
                End If
            Next

            ' The workbook is opened only after both dictionaries are built. A bad setting
            ' therefore leaves names unmapped but does not stop the read.
            Dim dt_Excel As DataTable = Wczytaj_Pierwszy_Arkusz()
            Dodaj_Kolumny(dt, "od", "do", "nieobecność")

            For Each row As DataRow In dt_Excel.Rows
                licznik = licznik + 1
                Dim _mapowanie As DataRow = dt.NewRow
                _mapowanie("Lp") = licznik
                _mapowanie("pracownik") = Pracownik_z_Wiersza(row)
                _mapowanie("od") = Format(JK_Data_Parse(row.Item("Od").ToString, ""), "yyyy-MM-dd")
                _mapowanie("do") = Format(JK_Data_Parse(row.Item("Do").ToString, ""), "yyyy-MM-dd")
                _mapowanie("nieobecność") = "błąd odszukania nieobecności"
                ' The lookup ignores case because the dictionary was built with OrdinalIgnoreCase.
                ' An unmatched name leaves the error text set above in the row.
                If _Mapowanie_Nazw.ContainsKey(row.Item("Nazwa_do_importu").ToString.Trim) Then
                    _mapowanie("nieobecność") = _Mapowanie_Nazw(row.Item("Nazwa_do_importu").ToString.Trim)
                End If
                dt.Rows.Add(_mapowanie)
                oo()
            Next

        Catch ex As Exception
            ' Rows already added before the exception stay in dt, and only saving is disabled.
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
            Button_Zapisz.Enabled = False
        End Try
    End Sub
End Class
