' Loads one chosen file into the form's shared DataTable dt, in the import mode picked by radio
' buttons. Some modes read semicolon text files with TextFieldParser (times, rates, absences,
' bonuses). Others read Excel workbooks through the ACE OLE DB provider (schedules, timesheets,
' zone changes, driver diets, bonuses). Every mode keeps the Lp and pracownik columns and adds its
' own columns only when the table is rebuilt. Rows are numbered from the shared counter licznik,
' so a later call can append rows with continued numbers. Settings read through JK_Rejestry supply
' sheet names, column names and formats, and the result is bound to DataGridView1.
Imports System.IO
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.ModuleRejestr
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.JK_Rejestry

Partial Public Class JK_Import_DorreLor
    Inherits JK_Bibliotekax_4.Form_Pusta

    ''' <summary>
    ''' With _wyczysc_dt True, dt is rebuilt with just Lp and pracownik and licznik restarts at
    ''' zero. With False, rows are appended to the existing columns, and each mode adds its own
    ''' columns only in the True case. An append is therefore expected to use the same mode as the
    ''' call that built the table, or row writes hit missing columns and fall into a Catch.
    ''' </summary>
    Private Sub Importuj_Dane(_wyczysc_dt As Boolean)

        ' The grid is unbound and its columns dropped before dt changes, so the columns generated
        ' later match whatever dt holds after this import.
        DataGridView1.AutoGenerateColumns = True
        DataGridView1.Columns.Clear()
        DataGridView1.DataSource = Nothing

        If _wyczysc_dt = True Then

            dt.Rows.Clear()
            dt.Columns.Clear()
            ' Lp is stored as a string column, so licznik is converted to text on assignment.
            dt.Columns.Add("Lp", Type.GetType("System.String"))
            dt.Columns.Add("pracownik", Type.GetType("System.String"))

            ' licznik keeps running across appended imports and is reset only here.
            licznik = 0
        End If

        ' Rejects an empty name and the bare filter patterns the dialog can leave as FileName, so
        ' only a real path reaches the import code.
        If OpenFileDialog1.FileName <> "" And OpenFileDialog1.FileName <> "*.txt" And OpenFileDialog1.FileName <> "*.xls" And OpenFileDialog1.FileName <> "*.xlsx" And OpenFileDialog1.FileName <> "*.*" Then
            Try

                ' Saving is enabled up front, and each failure path below turns it off again. It
                ' stays on only if no handler ran.
                Button_Zapisz.Enabled = True

                If RadioButton_Czas.Checked = True Then

                    If _wyczysc_dt = True Then

                        dt.Columns.Add("data", Type.GetType("System.String"))
                        dt.Columns.Add("od", Type.GetType("System.String"))
                        dt.Columns.Add("do", Type.GetType("System.String"))

                    End If
                    ' <-- need this so that the file is properly closed, when the
                    ' reader goes out of scope. The reader must be in scope
                    ' as long as you need more data.
                    Using parser As New FileIO.TextFieldParser(OpenFileDialog1.FileName)

                        ' Each line splits on ';' into pracownik, date, start and end, taken from
                        ' fields 0 to 3.
                        parser.TextFieldType = FileIO.FieldType.Delimited
                        parser.SetDelimiters(";")

                        Do While (parser.EndOfData = False)
                            Try
                                ' The counter grows before ReadFields, so a malformed line still
                                ' uses up a number and leaves a gap in Lp.
                                licznik = licznik + 1
                                Dim currentRow As String() = parser.ReadFields()
                                ' A line with fewer than four fields throws IndexOutOfRange after
                                ' the row has been added. That exception is not a
                                ' MalformedLineException, so it ends the import through the
                                ' outermost Catch.
                                dt.Rows.Add()
                                dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                                dt.Rows(dt.Rows.Count - 1)("pracownik") = currentRow(0)
                                ' The parsed date is re-emitted as yyyy-MM-dd, so every mode
                                ' stores dates in one text form whatever the file uses.
                                dt.Rows(dt.Rows.Count - 1)("data") = Format(JK_Data_Parse(currentRow(1).ToString, ""), "yyyy-MM-dd")
                                dt.Rows(dt.Rows.Count - 1)("od") = currentRow(2)
                                dt.Rows(dt.Rows.Count - 1)("do") = currentRow(3)

                            Catch ex As FileIO.MalformedLineException
                                ' A malformed line only sets the message and disables saving. The
                                ' loop goes on, so the rows read before and after it stay in dt.
                                Label_Ostatnio.Text = "nie udało się poprawnie zaimportować danych!"
                                Button_Zapisz.Enabled = False
                            End Try

                        Loop
                    End Using

                ElseIf RadioButton_CzasPracy_Monday.Checked = True Then

                    ' The weekly schedule mode needs two sheets. The sheet whose name starts with
                    ' 'grafik' gives the employee name, and the fixed sheet monitorowanie-czasu
                    ' gives the time entries.
                    Label_Ostatnio.Text = "czas pracy z pliku : " & OpenFileDialog1.FileName

                    'używamy dodatków
                    'Link do biblioteki ACE
                    'https://www.microsoft.com/en-us/download/details.aspx?id=54920

                    Dim conn As OleDb.OleDbConnection
                    Try
                        'pobieramy dane z bazy w pliku xls
                        'muss die Dateiendung unterschieden werden: xls und xlsx 

                        Dim v_Arkusz As String = ""

                        ' A failure while locating or reading the grafik sheet closes the workbook
                        ' and goes on to the outer Catch, which shows it and disables saving.
                        Dim con As OleDb.OleDbConnection
                        Try

                            ' HDR=No makes the provider name columns F1, F2, and so on, and
                            ' returns the first sheet row as data. The employee name is read from
                            ' that row further down.
                            con = New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties=""Excel 12.0 Xml;HDR=No;""")

                            Dim dataSet As DataTable

                            con.Open()
                            ' The Tables schema lists every sheet and named range as a TABLE_NAME
                            ' row, and the loop below searches it.
                            dataSet = con.GetSchema("Tables")
                            con.Close()

                            ' The array only records each TABLE_NAME. The loop needs just the
                            ' current entry.
                            Dim Arkusze(dataSet.Rows.Count) As String
                            Dim p_CNT As Integer = 0

                            For Each w As DataRow In dataSet.Rows

                                Arkusze(p_CNT) = w.Item("TABLE_NAME").ToString

                                ' Takes the text up to and including the first space, then trims
                                ' it. For a quoted name such as 'Grafik ABC$' this gives 'Grafik,
                                ' which the check below accepts. A name without a space gives an
                                ' empty string, because InStr returns 0.
                                v_Arkusz = Mid(Arkusze(p_CNT), 1, InStr(Arkusze(p_CNT), " ")).Trim

                                ' Worksheets end in '$', or in "$'" when quoted. Named ranges lack
                                ' that ending, so they are skipped.
                                If Arkusze(p_CNT).EndsWith("$") Or Arkusze(p_CNT).EndsWith("$'") Then

                                    If v_Arkusz.ToLower = "grafik" Or v_Arkusz.ToLower = "'grafik" Then
                                        ' The full table name, quotes included, is kept so it can
                                        ' go straight into the bracketed FROM clause.
                                        v_Arkusz = Arkusze(p_CNT)
                                        Exit For

                                    End If

                                End If

                                p_CNT = p_CNT + 1

                                ' Clearing after each non-match means v_Arkusz stays empty when no
                                ' sheet qualifies. The query below then names no sheet.
                                v_Arkusz = ""

                            Next

                            ' The whole grafik sheet is read only to get its first cell.
                            Dim query_Grafik As String = "SELECT * FROM [" & v_Arkusz & "]"
                            con.Open()

                            Dim oleExcelCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(query_Grafik, con)
                            Dim oleExcelAdapter As OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(oleExcelCommand)
                            dataSet = New DataTable()
                            oleExcelAdapter.Fill(dataSet)
                            oleExcelAdapter.Dispose()
                            oleExcelCommand.Dispose()

                            con.Close()
                            con.Dispose()

                            ' The first cell holds a title. Removing 'Grafik' and trimming turns
                            ' 'Grafik ABC' into 'ABC', which becomes pracownik for every row of
                            ' this file. Concatenating with "" turns a DBNull cell into an empty
                            ' string.
                            v_Arkusz = (dataSet.Rows(0).Item(0) & "").ToString.Replace("Grafik", "").Trim

                        Catch ex As Exception
                            oo()
                            If con IsNot Nothing Then con.Dispose()
                            Throw
                        End Try


                        Dim dt_Misja As New DataTable

                        ' This is a second, separate connection. IMEX=1 makes the provider read
                        ' mixed-type columns as text, so time and date cells come back as strings
                        ' for the parsing below.
                        Dim provider As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;HDR=No;Imex=1';"
                        Dim query As String = "SELECT * FROM [monitorowanie-czasu$]"

                        ' conn is assigned only here, after the grafik step has succeeded, and it
                        ' is the connection the Catch below disposes.
                        conn = New System.Data.OleDb.OleDbConnection(provider)
                        conn.Open()

                        Dim cmd_Misja As OleDb.OleDbCommand = New OleDb.OleDbCommand(query, conn)
                        Dim da As OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(cmd_Misja)

                        da.Fill(dt_Misja)
                        da.Dispose()
                        cmd_Misja.Dispose()
                        conn.Close()
                        conn.Dispose()


                        If _wyczysc_dt = True Then
                            dt.Columns.Add("data", Type.GetType("System.String"))
                            dt.Columns.Add("od", Type.GetType("System.String"))
                            dt.Columns.Add("do", Type.GetType("System.String"))
                        End If

                        'sprawdzenie czy czytać arkusz o długości > 2 kolumn zapobiec pobieraniu z arkuszy bez dużej wiedzy 


                        If dt_Misja.Columns.Count > 2 Then

                            ' With HDR=No the columns are F1 to F6. Rows with an empty F2 or the
                            ' 'ENDED BY' header text are dropped. F3 is the date, and F5 and F6
                            ' are the start and end times.
                            Dim rows_misja As DataRow() = dt_Misja.Select(" not F2 is null and F2 <> '' and F2 <> 'ENDED BY' ")

                            For Each row As DataRow In rows_misja

                                licznik = licznik + 1
                                dt.Rows.Add()
                                dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                                ' Every row of the file gets the same employee, taken from the
                                ' grafik title.
                                dt.Rows(dt.Rows.Count - 1)("pracownik") = v_Arkusz
                                dt.Rows(dt.Rows.Count - 1)("data") = Format(JK_Data_Parse(row.Item("F3").ToString, ""), "yyyy-MM-dd")
                                ' TimeValue keeps only the time of day, and the format gives a
                                ' fixed HH:mm:ss string.
                                dt.Rows(dt.Rows.Count - 1)("od") = Format(TimeValue(row.Item("F5").ToString), "HH:mm:ss")
                                dt.Rows(dt.Rows.Count - 1)("do") = Format(TimeValue(row.Item("F6").ToString), "HH:mm:ss")

                            Next
                        Else

                        End If

                    Catch ex As Exception
                        If conn IsNot Nothing Then conn.Dispose()
                        ' Both this sheet's errors and the rethrown grafik errors land here. The
                        ' user sees the provider message, and saving is disabled.
                        JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
                        Button_Zapisz.Enabled = False
                    End Try

                    oo()

                ElseIf RadioButton_CzasPracy_XLS.Checked = True Then
                    ' The two flags are True only when the stored setting reads TAK, in any case
                    ' and ignoring spaces. A missing setting is written with Nie, so the extra
                    ' columns are off by default.
                    Dim _kolumna_wydzial As Boolean = JK_Rejestry.Rejestr_Odczytaj_DopiszJakNieMa("Czy arkusz zawiera dla Czas pracy kolumne wydział", "Nie").ToString.Trim.ToUpper = "TAK"
                    Dim _kolumna_projekt As Boolean = JK_Rejestry.Rejestr_Odczytaj_DopiszJakNieMa("Czy arkusz zawiera dla Czas pracy kolumne projekt", "Nie").ToString.Trim.ToUpper = "TAK"

                    Label_Ostatnio.Text = "czas pracy z pliku : " & OpenFileDialog1.FileName

                    'używamy dodatków
                    'Link do biblioteki ACE
                    'https://www.microsoft.com/en-us/download/details.aspx?id=54920

                    Try
                        'pobieramy dane z bazy w pliku xls
                        'muss die Dateiendung unterschieden werden: xls und xlsx 

                        Dim dt_xls As New DataTable

                        ' The start time is stored as HH:mm. Every generated row starts at this
                        ' time, and its end is that time plus the hours in the cell.
                        Dim data_zaczecia_pracy_string As String = JK_Rejestry.Rejestr_Odczytaj("Godzina startu pracy pracowników (HH:mm)").ToString.Trim

                        Dim con As OleDb.OleDbConnection
                        Try
                            ' HDR=Yes turns the first sheet row into column names. That is what
                            ' lets the date headers be found by name below.
                            con = New OleDb.OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties=""Excel 12.0 Xml;HDR=Yes;Imex=1;""")

                            Dim dataSet As DataTable

                            con.Open()
                            dataSet = con.GetSchema("Tables")
                            con.Close()

                            Dim v_Arkusz As String = JK_Rejestry.Rejestr_Odczytaj("Nazwa arkusza danych").ToString.Trim
                            Dim v_Kolumny As String = ""

                            ' The column list is ' *, [X] as [pracownik] ', which keeps all
                            ' columns and adds an alias copy of the configured employee column.
                            ' The Select filter and the row mapping rely on that alias. For
                            ' example, sheet setting Dane gives FROM [Dane$].
                            v_Kolumny = v_Kolumny & " *, [" & JK_Rejestry.Rejestr_Odczytaj("Kolumna Pracownik").ToString.Trim & "] as [pracownik] "
                            If _kolumna_wydzial = True Then
                                ' The department and project aliases are added only when their
                                ' flags are on. The same flags decide below whether dt gets
                                ' matching columns.
                                v_Kolumny = v_Kolumny & " , [" & JK_Rejestry.Rejestr_Odczytaj("Kolumna Czas pracy - wydział").ToString.Trim & "] as [Wydział] "
                            End If
                            If _kolumna_projekt = True Then
                                v_Kolumny = v_Kolumny & " , [" & JK_Rejestry.Rejestr_Odczytaj("Kolumna Czas pracy - projekt").ToString.Trim & "] as [Projekt] "
                            End If

                            Dim query As String = "SELECT " & v_Kolumny & " FROM [" & v_Arkusz & "$]"
                            con.Open()

                            Dim oleExcelCommand As OleDb.OleDbCommand = New OleDb.OleDbCommand(query, con)
                            Dim oleExcelAdapter As OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(oleExcelCommand)
                            oleExcelAdapter.Fill(dt_xls)
                            oleExcelAdapter.Dispose()
                            oleExcelCommand.Dispose()

                            con.Close()
                            con.Dispose()


                        Catch ex As Exception
                            oo()
                            If con IsNot Nothing Then con.Dispose()
                            Throw
                        End Try

                        If _wyczysc_dt = True Then
                            dt.Columns.Add("data", Type.GetType("System.String"))
                            dt.Columns.Add("od", Type.GetType("System.String"))
                            dt.Columns.Add("do", Type.GetType("System.String"))
                            ' Projekt and Wydział exist in dt only when rebuilt with the flags on,
                            ' so appending with a flag newly on would write to a missing column.
                            If _kolumna_projekt = True Then
                                dt.Columns.Add("Projekt", Type.GetType("System.String"))
                            End If
                            If _kolumna_wydzial = True Then
                                dt.Columns.Add("Wydział", Type.GetType("System.String"))
                            End If

                        End If


                        'sprawdzenie czy czytać arkusz o długości > 1 kolumna zapobiec pobieraniu z arkuszy bez dużej wiedzy 


                        If dt_xls.Columns.Count > 1 Then

                            ' Rows without an employee are left out before the per-day expansion.
                            Dim rows_Czas_pracy As DataRow() = dt_xls.Select(" not pracownik is null and pracownik <> '' ")

                            Dim kolumny_daty As New List(Of DataColumn)

                            Dim data_zapisu As Object = Nothing

                            ' Each column whose header CDate can parse is treated as a day column
                            ' holding hours worked. Headers that fail to parse, such as the
                            ' employee or alias columns, are skipped silently by the empty Catch.
                            For Each _Kolumna As DataColumn In dt_xls.Columns

                                Try
                                    data_zapisu = CDate(_Kolumna.ColumnName)
                                    kolumny_daty.Add(_Kolumna)

                                Catch exx As Exception

                                End Try

                            Next

                            Dim v_Zamiana As String = JK_Rejestry.Rejestr_Odczytaj("Zamień w projekcie znak na inny (.^_)").ToString.Trim
                            Dim v_Znak_Stary As String = ""
                            Dim v_Znak_Nowy As String = ""

                            If v_Zamiana <> "" Then
                                ' The setting has the form old^new. For example, '.^_' makes '.'
                                ' the old character and '_' the new one, and these are applied to
                                ' project codes. An empty setting leaves projects unchanged.
                                v_Znak_Stary = v_Zamiana.Split("^")(0)
                                v_Znak_Nowy = v_Zamiana.Split("^")(1)
                            End If

                            ' The date format setting only decides how a day column's header text
                            ' is cut into yyyy-MM-dd below.
                            Dim v_Format_Daty As String = JK_Rejestry.Rejestr_Odczytaj("Format daty").ToString

                            ' BeginLoadData suspends notifications, index upkeep and constraints
                            ' while the many rows are added, and EndLoadData restores them.
                            dt.BeginLoadData()


                            ' Each employee row yields one dt row per day column with non-zero
                            ' hours, so one sheet row can produce many output rows.
                            For Each row As DataRow In rows_Czas_pracy

                                For Each _Kolumna_daty As DataColumn In kolumny_daty

                                    'sprawdeznie czas pracy jako wartość liczbowa <> 0
                                    If ("" & row.Item(_Kolumna_daty.ColumnName)).ToString.Trim <> "" Then
                                        ' A blank cell or a value of 0 hours makes no row. A dot
                                        ' decimal separator is turned into a comma first.
                                        ' Non-numeric text throws and ends the whole sheet through
                                        ' the outer Catch.
                                        If CDbl(("" & row.Item(_Kolumna_daty.ColumnName)).ToString.Trim.Replace(".", ",")) <> 0 Then

                                            licznik = licznik + 1
                                            ' The row is filled while detached and added only when
                                            ' complete, so a conversion error leaves no
                                            ' half-filled row in dt.
                                            Dim _mapowanie As DataRow = dt.NewRow
                                            _mapowanie("Lp") = licznik
                                            _mapowanie("pracownik") = row.Item("pracownik").ToString
                                            ' Appending ':00' turns the HH:mm setting into a full
                                            ' time. For example, '07:00' becomes 07:00:00.
                                            _mapowanie("od") = Format(TimeValue(data_zaczecia_pracy_string & ":00"), "HH:mm:ss")

                                            If _kolumna_projekt = True Then
                                                If v_Znak_Stary <> "" Then
                                                    _mapowanie("Projekt") = ("" & row.Item("Projekt")).ToString.Trim.Replace(v_Znak_Stary, v_Znak_Nowy)
                                                Else
                                                    _mapowanie("Projekt") = ("" & row.Item("Projekt")).ToString.Trim
                                                End If

                                            End If
                                            If _kolumna_wydzial = True Then
                                                _mapowanie("Wydział") = "" & row.Item("Wydział")
                                            End If


                                            ' The header is cut by character position. For
                                            ' dd.MM.rrrr, the year is characters 7 to 10, the
                                            ' month 4 to 5 and the day 1 to 2. A format outside
                                            ' these cases leaves data unset.
                                            Select Case v_Format_Daty

                                                Case "dd.MM.rrrr"
                                                    _mapowanie("data") = Mid(_Kolumna_daty.ColumnName, 7, 4) & "-" & Mid(_Kolumna_daty.ColumnName, 4, 2) & "-" & Mid(_Kolumna_daty.ColumnName, 1, 2)

                                                Case "MM.dd.rrrr", "MM-dd-rrrr"
                                                    ' Both month-first formats place the month at
                                                    ' characters 1 to 2 and the day at 4 to 5. The
                                                    ' separator character is never read.
                                                    _mapowanie("data") = Mid(_Kolumna_daty.ColumnName, 7, 4) & "-" & Mid(_Kolumna_daty.ColumnName, 1, 2) & "-" & Mid(_Kolumna_daty.ColumnName, 4, 2)

                                                Case "rrrr-MM-dd"
                                                    _mapowanie("data") = _Kolumna_daty.ColumnName

                                            End Select

                                            ' Adds the cell's hours to the start time. For
                                            ' example, start 07:00:00 with 8 in the cell gives
                                            ' 15:00:00, and 7.5 gives 14:30:00. A sum past
                                            ' midnight wraps, because only the time of day is
                                            ' formatted.
                                            _mapowanie("do") = Format(TimeValue(_mapowanie("od")).AddHours(row.Item(_Kolumna_daty.ColumnName)), "HH:mm:ss")

                                            dt.Rows.Add(_mapowanie)

                                            oo()

                                        End If
                                    End If
                                Next


                            Next

                            ' AcceptChanges marks the loaded rows as unchanged, so they carry no
                            ' Added state into later processing of dt.
                            dt.AcceptChanges()
                            dt.EndLoadData()


                        Else

                        End If

                    Catch ex As Exception
                        JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
                        Button_Zapisz.Enabled = False
                    End Try

                    oo()

                ElseIf RadioButton_Kadromierz.Checked = True Then

                    Label_Ostatnio.Text = "zestawienia czasu pracy z pliku : " & OpenFileDialog1.FileName

                    'używamy dodatków
                    'Link do biblioteki ACE
                    'https://www.microsoft.com/en-us/download/details.aspx?id=54920

                    Try
                        'pobieramy dane z bazy w pliku xls
                        'muss die Dateiendung unterschieden werden: xls und xlsx 

                        Dim dt_Excel As New DataTable

                        ' The sheet name Czas_przepracowany is fixed. HDR=YES makes the header row
                        ' supply the column names used below: Nazwisko, Imie, Kod, data, and the
                        ' W1 and W2 start and end columns.
                        Dim provider As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;HDR=YES';"
                        Dim query As String = "SELECT * FROM [Czas_przepracowany$]"
                        Dim conn As OleDb.OleDbConnection
                        conn = New System.Data.OleDb.OleDbConnection(provider)
                        conn.Open()

                        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(query, conn)
                        Dim da As OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(cmd)

                        da.Fill(dt_Excel)
                        da.Dispose()
                        cmd.Dispose()
                        conn.Close()
                        conn.Dispose()



                        If _wyczysc_dt = True Then

                            dt.Columns.Add("data", Type.GetType("System.String"))
                            dt.Columns.Add("od", Type.GetType("System.String"))
                            dt.Columns.Add("do", Type.GetType("System.String"))

                        End If
                        ' Set once any shift on any row has equal start and end, which includes
                        ' two empty cells. It triggers one summary message after the loop.
                        Dim czy_Pominieto As Boolean = False
                        For Each row As DataRow In dt_Excel.Rows

                            ' The counter grows once per sheet row, so the first and second shifts
                            ' of the same row share one Lp value.
                            licznik = licznik + 1
                            ' Concatenating with "" compares DBNull cells as empty text. A shift
                            ' is imported only when its start and end differ. For example, W1
                            ' 08:00 to 16:00 with an empty W2 gives one row and sets the skip
                            ' flag.
                            If row.Item("W1_GodzOd") & "" <> row.Item("W1_GodzDo") & "" Then
                                dt.Rows.Add()
                                dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                                ' The employee key depends on the form's name-order option:
                                ' surname first, first name first, or otherwise the code column.
                                If RB_Nazwisko.Checked = True Then
                                    dt.Rows(dt.Rows.Count - 1)("pracownik") = row.Item("Nazwisko") & " " & row.Item("Imie")
                                ElseIf RB_Imie.Checked = True Then
                                    dt.Rows(dt.Rows.Count - 1)("pracownik") = row.Item("Imie") & " " & row.Item("Nazwisko")
                                Else
                                    dt.Rows(dt.Rows.Count - 1)("pracownik") = row.Item("Kod")
                                End If
                                dt.Rows(dt.Rows.Count - 1)("data") = Format(JK_Data_Parse(row.Item("data").ToString, ""), "yyyy-MM-dd")
                                ' The sheet holds HH:mm values, and ':00' is appended to match the
                                ' HH:mm:ss form of the other modes.
                                dt.Rows(dt.Rows.Count - 1)("od") = row.Item("W1_GodzOd") & ":00"
                                dt.Rows(dt.Rows.Count - 1)("do") = row.Item("W1_GodzDo") & ":00"
                            Else
                                czy_Pominieto = True
                            End If

                            If row.Item("W2_GodzOd") & "" <> row.Item("W2_GodzDo") & "" Then
                                dt.Rows.Add()
                                dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                                If RB_Nazwisko.Checked = True Then
                                    dt.Rows(dt.Rows.Count - 1)("pracownik") = row.Item("Nazwisko") & " " & row.Item("Imie")
                                ElseIf RB_Imie.Checked = True Then
                                    dt.Rows(dt.Rows.Count - 1)("pracownik") = row.Item("Imie") & " " & row.Item("Nazwisko")
                                Else
                                    dt.Rows(dt.Rows.Count - 1)("pracownik") = row.Item("Kod")
                                End If
                                dt.Rows(dt.Rows.Count - 1)("data") = Format(JK_Data_Parse(row.Item("data").ToString, ""), "yyyy-MM-dd")
                                dt.Rows(dt.Rows.Count - 1)("od") = row.Item("W2_GodzOd") & ":00"
                                dt.Rows(dt.Rows.Count - 1)("do") = row.Item("W2_GodzDo") & ":00"
                            Else
                                czy_Pominieto = True
                            End If


                            oo()

                        Next

                        If czy_Pominieto = True Then
                            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", "||Pominieto pozycje gdzie godzina OD = DO", "")
                        End If


                    Catch ex As Exception
                        JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
                        Button_Zapisz.Enabled = False
                    End Try

                    oo()

                ElseIf RadioButton_Nieobecnosci_Roger.Checked Then

                    ' The ROGER modes and the summaries mode build their rows in separate methods,
                    ' which receive the same dt and counter.
                    Wczytaj_Nieobecnosci_ROGER(dt, licznik)

                ElseIf RadioButton_CzasPracy_ROGER.Checked Then
                    Wczytaj_CzasPracy_ROGER(dt, licznik)

                ElseIf RadioButton_Stawki.Checked = True Then

                    If _wyczysc_dt = True Then

                        ' The rates mode adds akronim and stawka next to pracownik.
                        dt.Columns.Add("akronim", Type.GetType("System.String"))
                        dt.Columns.Add("stawka", Type.GetType("System.String"))

                    End If
                    ' <-- need this so that the file is properly closed, when the
                    ' reader goes out of scope. The reader must be in scope
                    ' as long as you need more data.


                    Using parser As New FileIO.TextFieldParser(OpenFileDialog1.FileName, System.Text.Encoding.Default)

                        parser.TextFieldType = FileIO.FieldType.Delimited
                        parser.SetDelimiters(";")

                        Do While (parser.EndOfData = False)
                            Try
                                licznik = licznik + 1
                                Dim currentRow As String() = parser.ReadFields()
                                dt.Rows.Add()
                                dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                                dt.Rows(dt.Rows.Count - 1)("pracownik") = currentRow(0)
                                dt.Rows(dt.Rows.Count - 1)("akronim") = currentRow(1)
                                ' Removing spaces turns a thousands-spaced value such as '1
                                ' 250,00' into '1250,00'.
                                dt.Rows(dt.Rows.Count - 1)("stawka") = currentRow(2).ToString.Replace(" ", "")

                            Catch ex As FileIO.MalformedLineException
                                Label_Ostatnio.Text = "nie udało się poprawnie zaimportować danych!"
                                Button_Zapisz.Enabled = False
                            End Try

                        Loop

                    End Using

                ElseIf RadioButton_Nieobecnosci.Checked = True Then
                    Label_Ostatnio.Text = "nieobecności z pliku : " & OpenFileDialog1.FileName

                    If _wyczysc_dt = True Then

                        dt.Columns.Add("od", Type.GetType("System.String"))
                        dt.Columns.Add("do", Type.GetType("System.String"))
                        dt.Columns.Add("nieobecność", Type.GetType("System.String"))

                    End If
                    ' <-- need this so that the file is properly closed, when the
                    ' reader goes out of scope. The reader must be in scope
                    ' as long as you need more data.

                    Using parser As New FileIO.TextFieldParser(OpenFileDialog1.FileName)

                        parser.TextFieldType = FileIO.FieldType.Delimited
                        parser.SetDelimiters(";")

                        Do While (parser.EndOfData = False)
                            Try
                                licznik = licznik + 1
                                Dim currentRow As String() = parser.ReadFields()
                                dt.Rows.Add()
                                dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                                dt.Rows(dt.Rows.Count - 1)("pracownik") = currentRow(0)
                                ' In the absence file, fields 1 and 2 are the first and last day,
                                ' and both are stored as yyyy-MM-dd.
                                dt.Rows(dt.Rows.Count - 1)("od") = Format(JK_Data_Parse(currentRow(1).ToString, ""), "yyyy-MM-dd")
                                dt.Rows(dt.Rows.Count - 1)("do") = Format(JK_Data_Parse(currentRow(2).ToString, ""), "yyyy-MM-dd")

                                Dim Nazwa_nieobecnosci As String = "błąd odszukania nieobecności"
                                Dim Typy_Dt As DataTable = Nothing

                                ' With own codes set to Tak, the file code is matched against the
                                ' first two characters of TNB_Akronim. Otherwise it must equal the
                                ' whole acronym. Only active types count, and single quotes are
                                ' doubled for the SQL literal.
                                If JK_Rejestry.Rejestr_Odczytaj("Własne kody nieobecności") = "Tak" Then
                                    Typy_Dt = Tabela_Select("TNB_TnbId, TNB_Akronim, TNB_Nazwa", "CDN.TypNieobec", "TNB_Nieaktywny=0 and substring(TNB_Akronim,1,2)='" & currentRow(3).Replace("'", "''") & "'", "TNB_Nazwa")
                                Else
                                    Typy_Dt = Tabela_Select("TNB_TnbId, TNB_Akronim, TNB_Nazwa", "CDN.TypNieobec", "TNB_Nieaktywny=0 and TNB_Akronim='" & currentRow(3).Replace("'", "''") & "'", "TNB_Nazwa")
                                End If


                                ' No match keeps the placeholder text in the row. Several matches
                                ' take the first by TNB_Nazwa order.
                                If Typy_Dt.Rows.Count > 0 Then
                                    Nazwa_nieobecnosci = Typy_Dt.Rows(0).Item("TNB_Nazwa")
                                End If

                                dt.Rows(dt.Rows.Count - 1)("nieobecność") = Nazwa_nieobecnosci

                            Catch ex As FileIO.MalformedLineException
                                Label_Ostatnio.Text = "nie udało się poprawnie zaimportować danych!"
                                Button_Zapisz.Enabled = False
                            End Try

                        Loop

                    End Using

                ElseIf RadioButton_ZmianaStrefyPracy.Checked = True Then

                    Label_Ostatnio.Text = "zmiana strefy pracy z pliku : " & OpenFileDialog1.FileName

                    Try
                        Dim dt_Excel As New DataTable

                        Dim provider As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;IMEX=1;HDR=YES';"

                        ' Each zone has a list of sheet column names separated by '^', plus the
                        ' acronym written to matching rows. A list set to BRAK turns that zone
                        ' off.
                        Dim _lista_start_1 As String = JK_Rejestry.Rejestr_Odczytaj("Lista kolumn zmieniająca strefę pracy na STREFA 1").ToString.Trim
                        Dim _akronim_1 As String = JK_Rejestry.Rejestr_Odczytaj("STREFA 1 - Akronim strefy").ToString.Trim

                        Dim _lista_start_2 As String = JK_Rejestry.Rejestr_Odczytaj("Lista kolumn zmieniająca strefę pracy na STREFA 2").ToString.Trim
                        Dim _akronim_2 As String = JK_Rejestry.Rejestr_Odczytaj("STREFA 2 - Akronim strefy").ToString.Trim

                        Dim _lista_start_3 As String = JK_Rejestry.Rejestr_Odczytaj("Lista kolumn zmieniająca strefę pracy na STREFA 3").ToString.Trim
                        Dim _akronim_3 As String = JK_Rejestry.Rejestr_Odczytaj("STREFA 3 - Akronim strefy").ToString.Trim

                        ' The sheet setting and the range setting form one FROM target. For
                        ' example, Arkusz and A3:Z200 give [Arkusz$A3:Z200], and the header row
                        ' sits inside that range.
                        Dim query As String = "SELECT * FROM [" & JK_Rejestry.Rejestr_Odczytaj("Nazwa arkusza Zmiana strefy pracy").ToString.Trim & "$" & JK_Rejestry.Rejestr_Odczytaj("Zakres danych z nagłówkami przy imporcie Zmiana strefy pracy").ToString.Trim & "] "

                        ' Built from a query and a connection string, the adapter opens and closes
                        ' its own connection inside Fill.
                        Dim da As OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(query, provider)

                        da.Fill(dt_Excel)
                        da.Dispose()


                        If _wyczysc_dt = True Then

                            dt.Columns.Add("data", Type.GetType("System.String"))
                            dt.Columns.Add("nowa strefa", Type.GetType("System.String"))

                        End If

                        ' Used only with the combined-key option. It holds column names joined by
                        ' '+', and their values are concatenated into the employee key.
                        Dim _kolumna_pracownik As String = JK_Rejestry.Rejestr_Odczytaj("Nazwy kolumn zawierającej łączony Akronim/Kod pracownika").ToString.Trim

                        Dim _lista As String()
                        Dim _akronim As String

                        Dim _czy_strefa As Boolean = False
                        For Each wiersz_execel As DataRow In dt_Excel.Rows
                            ' Each sheet row is checked against all three zones in turn. A day
                            ' listed under several zones yields one row per zone.
                            For _St = 1 To 3

                                Select Case _St
                                    Case 1
                                        _czy_strefa = _lista_start_1.Trim.ToUpper <> "BRAK"
                                        _lista = _lista_start_1.Trim.ToUpper.Split("^")
                                        _akronim = _akronim_1
                                    Case 2
                                        _czy_strefa = _lista_start_2.Trim.ToUpper <> "BRAK"
                                        _lista = _lista_start_2.Trim.ToUpper.Split("^")
                                        _akronim = _akronim_2
                                    Case 3
                                        _czy_strefa = _lista_start_3.Trim.ToUpper <> "BRAK"
                                        _lista = _lista_start_3.Trim.ToUpper.Split("^")
                                        _akronim = _akronim_3
                                End Select

                                If _czy_strefa Then
                                    For _s = 0 To _lista.Length - 1
                                        'dzielimy komorki w excelu na pojedyncz dziala
                                        Dim str_czy_daty_sa_w_excel_split() = wiersz_execel(_lista(_s).Trim.Replace(".", "#")).ToString.Split(",")
                                        For _s1 = 0 To str_czy_daty_sa_w_excel_split.Length - 1
                                            If str_czy_daty_sa_w_excel_split(_s1).Trim <> "" Then
                                                licznik = licznik + 1

                                                Dim _mapowanie As DataRow = dt.NewRow
                                                ' The date comes from the form's year and month
                                                ' controls plus the day from the cell. For year Y,
                                                ' month index 2 and cell '3, 17', this gives Y-03-03
                                                ' and Y-03-17. A non-numeric day makes CInt throw,
                                                ' which ends the mode in its Catch.
                                                _mapowanie("data") = NumericUpDown_Rok.Value & "-" & Format(ComboBox_Miesiac.SelectedIndex + 1, "00") & "-" & Format(CInt(str_czy_daty_sa_w_excel_split(_s1).Trim), "00")
                                                _mapowanie("Lp") = licznik
                                                If RB_Nazwisko.Checked = True Then
                                                    _mapowanie("pracownik") = wiersz_execel("Nazwisko") & " " & wiersz_execel("Imie")
                                                ElseIf RB_Imie.Checked = True Then
                                                    _mapowanie("pracownik") = wiersz_execel("Imie") & " " & wiersz_execel("Nazwisko")
                                                ElseIf RB_Laczona.Checked = True Then
                                                    ' For example, a setting 'Akronim + Kod' appends
                                                    ' each named column's value and a space, then trims
                                                    ' the result.
                                                    For i = 0 To _kolumna_pracownik.Split("+").Length - 1
                                                        _mapowanie("pracownik") &= wiersz_execel(_kolumna_pracownik.Split("+")(i).Trim) & " "
                                                    Next
                                                    _mapowanie("pracownik") = _mapowanie("pracownik").ToString.Trim

                                                Else
                                                    _mapowanie("pracownik") = wiersz_execel("Kod")
                                                End If

                                                _mapowanie("nowa strefa") = _akronim

                                                ' Rows whose employee key comes out empty are not
                                                ' added, though licznik has already advanced, so Lp
                                                ' can skip numbers.
                                                If _mapowanie("pracownik").ToString.Trim <> "" Then
                                                    dt.Rows.Add(_mapowanie)
                                                End If

                                                oo()

                                            End If
                                        Next

                                    Next
                                End If
                            Next
                        Next

                        oo()

                    Catch ex As Exception
                        JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
                        Button_Zapisz.Enabled = False
                    End Try


                ElseIf RadioButton_Diety.Checked = True Then

                    ' The configured diet column is copied into a dt column named 'dod ' plus that
                    ' name.
                    Dim Nazwa_Kolumny_diet As String = JK_Rejestry.Rejestr_Odczytaj("Nazwa kolumny diet kierowców").ToString.Trim

                    If _wyczysc_dt = True Then

                        dt.Columns.Add("dod " & Nazwa_Kolumny_diet, Type.GetType("System.String"))
                        dt.Columns.Add("okres", Type.GetType("System.String"))
                        dt.Columns.Add("Kraj", Type.GetType("System.String"))

                    End If

                    Try

                        Dim dt_Excel As New DataTable

                        Dim provider As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;HDR=YES';"
                        Dim query As String = "SELECT * FROM [" & JK_Rejestry.Rejestr_Odczytaj("Nazwa arkusza danych diet kierowców").ToString.Trim & "$]"
                        Dim conn As OleDb.OleDbConnection
                        conn = New System.Data.OleDb.OleDbConnection(provider)
                        conn.Open()

                        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(query, conn)
                        Dim da As OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(cmd)

                        da.Fill(dt_Excel)
                        da.Dispose()
                        cmd.Dispose()
                        conn.Close()
                        conn.Dispose()


                        For Each r As DataRow In dt_Excel.Rows

                            licznik = licznik + 1
                            dt.Rows.Add()
                            dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                            ' The employee and period come from columns named by the form's fields
                            ' _Kolumna_Pracownika and _Kolumna_Okres. Kraj is a fixed column name.
                            dt.Rows(dt.Rows.Count - 1)("pracownik") = r.Item(_Kolumna_Pracownika)
                            dt.Rows(dt.Rows.Count - 1)("dod " & Nazwa_Kolumny_diet) = r.Item(Nazwa_Kolumny_diet)
                            dt.Rows(dt.Rows.Count - 1)("Kraj") = r.Item("Kraj")
                            dt.Rows(dt.Rows.Count - 1)("okres") = Format(JK_Data_Parse(r.Item(_Kolumna_Okres).ToString, ""), "yyyy-MM-dd")

                        Next

                        DataGridView1.DataSource = dt

                        ' The count is of all rows in dt, including rows kept from an earlier
                        ' appended import.
                        JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Zielony, JK_Funkcje_Graficzne._Ikona.Ok, "", "||Wczytano pracowników:" & dt.Rows.Count, "")

                    Catch ex As Exception
                        JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
                        Button_Zapisz.Enabled = False
                    End Try

                    oo()

                ElseIf RadioButton_Zestawienia.Checked = True Then

                    Wczytaj_Zestawienia(dt, licznik)

                Else


                    Label_Ostatnio.Text = "dodatki płacowe z pliku : " & OpenFileDialog1.FileName

                    ' The setting is expected to hold a number from 1 to 8, converted implicitly
                    ' to Integer. It decides how many fields after pracownik are additives in the
                    ' text file.
                    Dim _Ilosc_dodatkow As Integer = JK_Rejestry.Rejestr_Odczytaj("Ilość dodatków (1-8)")
                    ' When on, the bonus data carries a payroll list symbol, which is written to
                    ' lista. Otherwise lista stays empty.
                    Dim _Czy_premie_zawieraja_kod_listy As Boolean = JK_Rejestry.Rejestr_Odczytaj("Czy plik premii zawiera symbol listy płac <Tak/Nie>").ToString.Trim.ToUpper = "TAK"

                    ' <-- need this so that the file is properly closed, when the reader goes out of scope. 
                    ' The reader must be in scope as long as you need more data.

                    If czy_dodatki_XLS Then

                        'używamy dodatków
                        'Link do biblioteki ACE
                        'https://www.microsoft.com/en-us/download/details.aspx?id=54920

                        If _wyczysc_dt = True Then
                            ' _Kolumna_ListaDodatkow lists sheet column names separated by ';'.
                            ' Each becomes a dt column numbered from zero. For example, 'A;B'
                            ' gives 'dod0 A' and 'dod1 B', unlike the text branch, which numbers
                            ' from one.
                            For _Kolumna_ListaDodatkow_Split_ID = 0 To _Kolumna_ListaDodatkow.Split(";").Length - 1
                                dt.Columns.Add("dod" & _Kolumna_ListaDodatkow_Split_ID & " " & _Kolumna_ListaDodatkow.Split(";")(_Kolumna_ListaDodatkow_Split_ID), Type.GetType("System.String"))
                            Next
                            dt.Columns.Add("okres", Type.GetType("System.String"))
                            dt.Columns.Add("lista", Type.GetType("System.String"))
                        End If

                        Dim conn As OleDb.OleDbConnection
                        Try
                            'pobieramy dane z bazy w pliku xls
                            'muss die Dateiendung unterschieden werden: xls und xlsx 

                            Dim dt_Excel As New DataTable

                            Dim provider As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & OpenFileDialog1.FileName & ";Extended Properties='Excel 12.0;HDR=YES';"
                            ' The sheet name premie is fixed. With HDR=YES its header row must
                            ' contain every name from the additive list and the configured period,
                            ' employee and list columns.
                            Dim query As String = "SELECT * FROM [premie$]"

                            conn = New System.Data.OleDb.OleDbConnection(provider)
                            conn.Open()

                            Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(query, conn)
                            Dim da As OleDb.OleDbDataAdapter = New System.Data.OleDb.OleDbDataAdapter(cmd)

                            da.Fill(dt_Excel)
                            da.Dispose()
                            cmd.Dispose()
                            conn.Close()
                            conn.Dispose()

                            For Each row As DataRow In dt_Excel.Rows

                                licznik = licznik + 1
                                dt.Rows.Add()
                                dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                                dt.Rows(dt.Rows.Count - 1)("pracownik") = row.Item(_Kolumna_Pracownika)
                                For _Kolumna_ListaDodatkow_Split_ID = 0 To _Kolumna_ListaDodatkow.Split(";").Length - 1
                                    dt.Rows(dt.Rows.Count - 1)("dod" & _Kolumna_ListaDodatkow_Split_ID & " " & _Kolumna_ListaDodatkow.Split(";")(_Kolumna_ListaDodatkow_Split_ID)) = row.Item(_Kolumna_ListaDodatkow.Split(";")(_Kolumna_ListaDodatkow_Split_ID))
                                Next

                                ' A period shorter than 10 characters is taken as month and year.
                                ' '01.' is prefixed and '-' becomes '.', so 'MM-YYYY' is parsed as
                                ' '01.MM.YYYY', the first day of that month.
                                If row.Item(_Kolumna_Okres).ToString.Trim.Length < 10 Then
                                    dt.Rows(dt.Rows.Count - 1)("okres") = Format(JK_Data_Parse("01." & row.Item(_Kolumna_Okres).ToString.Replace("-", "."), ""), "yyyy-MM-dd")
                                Else
                                    dt.Rows(dt.Rows.Count - 1)("okres") = Format(JK_Data_Parse(row.Item(_Kolumna_Okres).ToString, ""), "yyyy-MM-dd")

                                End If
                                If _Czy_premie_zawieraja_kod_listy = True Then
                                    dt.Rows(dt.Rows.Count - 1)("lista") = row.Item(_Kolumna_Lista)
                                End If
                            Next

                        Catch ex As Exception
                            If conn IsNot Nothing Then conn.Dispose()
                            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "", ex.Message, "")
                            Button_Zapisz.Enabled = False
                        End Try


                    Else

                        If _wyczysc_dt = True Then

                            For i = 1 To _Ilosc_dodatkow
                                ' The text columns are named from the settings 'Dodatek 1' to
                                ' 'Dodatek n'. The same names are read again for each line below,
                                ' so they must not change between the two reads.
                                dt.Columns.Add("dod" & i & " " & JK_Rejestry.Rejestr_Odczytaj("Dodatek " & i), Type.GetType("System.String"))
                            Next
                            dt.Columns.Add("okres", Type.GetType("System.String"))
                            dt.Columns.Add("lista", Type.GetType("System.String"))

                        End If

                        Using parser As New FileIO.TextFieldParser(OpenFileDialog1.FileName)

                            parser.TextFieldType = FileIO.FieldType.Delimited
                            parser.SetDelimiters(";")

                            Do While (parser.EndOfData = False)
                                Try
                                    licznik = licznik + 1
                                    Dim currentRow As String() = parser.ReadFields()
                                    dt.Rows.Add()
                                    dt.Rows(dt.Rows.Count - 1)("Lp") = licznik
                                    dt.Rows(dt.Rows.Count - 1)("pracownik") = currentRow(0)

                                    ' After the loop, l_dod equals _Ilosc_dodatkow + 1. The period
                                    ' is therefore the field right after the last additive, and
                                    ' the list symbol follows it. With 3 additives, fields 1 to 3
                                    ' are additives, field 4 is the period and field 5 is the
                                    ' list.
                                    Dim l_dod As Integer = 1
                                    For l_dod = 1 To _Ilosc_dodatkow
                                        dt.Rows(dt.Rows.Count - 1)("dod" & l_dod & " " & JK_Rejestry.Rejestr_Odczytaj("Dodatek " & l_dod)) = currentRow(l_dod)
                                    Next


                                    dt.Rows(dt.Rows.Count - 1)("okres") = Format(JK_Data_Parse(currentRow(l_dod).ToString, ""), "yyyy-MM-dd")

                                    If _Czy_premie_zawieraja_kod_listy = True Then
                                        dt.Rows(dt.Rows.Count - 1)("lista") = currentRow(l_dod + 1)
                                    End If

                                Catch ex As FileIO.MalformedLineException
                                    Label_Ostatnio.Text = "nie udało się poprawnie zaimportować danych!"
                                    Button_Zapisz.Enabled = False
                                End Try

                            Loop
                        End Using
                    End If

                End If

                ' dt is bound even when a mode reported an error, so the grid shows whatever rows
                ' were added before the failure.
                DataGridView1.DataSource = dt
            Catch ex As Exception
                ' This catches failures no inner handler took, such as short text lines, errors
                ' from the text modes, and errors from the separate loading methods.
                Label_Ostatnio.Text = "nie udało się zaimportować danych!"
                Button_Zapisz.Enabled = False
            End Try

        Else
            ' Reached for an empty name or a bare filter pattern. Nothing is read, and saving is
            ' disabled.
            Label_Ostatnio.Text = "nie wybrałeś pliku do zaimportowania!"
            Button_Zapisz.Enabled = False
        End If


    End Sub
End Class
