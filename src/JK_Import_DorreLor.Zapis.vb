Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Odbc

Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Module_Optima
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_LOG
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.JK_Reduktor_Pamieci
Imports JK_Bibliotekax_4.Module_Form_Status
Imports JK_Bibliotekax_4.Form_Pusta_Module
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.JK_Module1
Imports JK_Bibliotekax_4.Module_Komunikat

Partial Public Class JK_Import_DorreLor
    Inherits JK_Bibliotekax_4.Form_Pusta

#Region "ZAPIS DANYCH"

    ''' <summary>
    ''' Writes the rows of dt into the payroll database, choosing one import mode from the checked
    ''' radio button: work-time summaries, attendance hours, hour-zone changes, absences, pay rates,
    ''' allowances, or bonuses and additions when no other mode is checked. Some modes go through
    ''' COM session objects opened by JK_CDN_Logowanie_OPT; the others build SQL text for
    ''' Tabela_Select, Tabela_Insert and Tabela_WykonajPolecenie. The employee match is chosen by
    ''' RB_Imie, RB_Nazwisko, RB_Laczona or RB_Atrybut, with the employee code as the fallback. Each
    ''' row gets its outcome in a status column that is added first when missing, and the grid is
    ''' rebound at the end to show it.
    ''' </summary>
    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click

        ' Paired with JK_Powiedz(False) at the end of the method, which runs after both the demo
        ' path and the import path.
        JK_Powiedz(True)

        ' In demo mode nothing is written; the Else branch only shows a message box.
        If _Czy_Wersja_Demo = False Then
            TS_ProgressBar.Visible = True

            Dim _Czy_Arkusz_zawiera_Wydzial As Boolean = False
            Dim _Czy_Arkusz_zawiera_Projekt As Boolean = False

            ' Both column options are read with "Nie" as the fallback text. Only the trimmed value
            ' TAK, in any letter case, turns an option on, and the options only affect the
            ' attendance import.
            _Czy_Arkusz_zawiera_Wydzial = (JK_Rejestry.Rejestr_Odczytaj_DopiszJakNieMa("Czy arkusz zawiera dla Czas pracy kolumne wydział", "Nie").ToString.Trim.ToUpper = "TAK")
            _Czy_Arkusz_zawiera_Projekt = (JK_Rejestry.Rejestr_Odczytaj_DopiszJakNieMa("Czy arkusz zawiera dla Czas pracy kolumne projekt", "Nie").ToString.Trim.ToUpper = "TAK")

            ' Columns.Item returns Nothing for an unknown name, and TypeOf Nothing Is DataColumn
            ' is False, so the status column is added only when it is missing. The grid is rebound
            ' so the new column shows.
            If (TypeOf (dt.Columns.Item("status")) Is DataColumn) = False Then
                Dim _kolumna_z_statusem As New DataColumn("status")
                dt.Columns.Add(_kolumna_z_statusem)

                DataGridView1.DataSource = dt
            End If

            ' Any exception not caught inside a branch ends the loop early. The rest of the rows
            ' keep their old status and the message appears in Label_Ostatnio.
            Try

                ' Summary mode works through COM objects. It needs a successful login before any
                ' row is processed; when the login fails, this branch does nothing.
                If RadioButton_Zestawienia.Checked = True Then
                    If JK_CDN_Logowanie_OPT("KB;PK", TSCB_Wielofirmowosc, New CDNBase.Application, JK_OPT_Login, False, Nothing, False) Then

                        For Each _wiersz As System.Data.DataRow In dt.Rows
                            Try
                                ' A new session is created for every row, so Save at the end of
                                ' the row only commits that row's summary. A failed row does not
                                ' leave pending changes for the next one.
                                JK_OPT_Sesja = JK_OPT_Login.CreateSession

                                Dim Pracownicy As CDNPrac.Pracownicy = JK_OPT_Sesja.CreateObject("CDN.Pracownicy")
                                Dim Pracownik As CDNPrac.Pracownik

                                Dim _Czy_Poprawny_pracownik As Boolean = False

                                ' The file value is matched against the trimmed surname and first
                                ' name joined by one space. Quotes are doubled so a name with an
                                ' apostrophe still forms a valid SQL literal. The first PRI_Kod
                                ' found is then used to fetch the COM employee object.
                                If RB_Nazwisko.Checked = True Then
                                    Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Nazwisko) + N' ' + rtrim(PRI_Imie1) = '" & _wiersz("pracownik").ToString.Trim.Replace("'", "''") & "'", "", False, 0)

                                    If _dt_pracownikow.Rows.Count > 0 Then
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & _dt_pracownikow.Rows(0).Item("Pracownik") & "'")
                                        _Czy_Poprawny_pracownik = True
                                    End If
                                ElseIf RB_Imie.Checked = True Then
                                    Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Imie1) + N' ' + rtrim(PRI_Nazwisko) = '" & _wiersz("pracownik").ToString.Trim.Replace("'", "''") & "'", "", False, 0)

                                    If _dt_pracownikow.Rows.Count > 0 Then
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & _dt_pracownikow.Rows(0).Item("Pracownik") & "'")
                                        _Czy_Poprawny_pracownik = True
                                    End If
                                Else
                                    ' In code mode the query only confirms that the code exists in
                                    ' Pracidx. The employee object is then fetched with the code
                                    ' from the file itself, trimmed and quote-doubled the same
                                    ' way.
                                    Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "PRi_Kod = '" & _wiersz("Pracownik").ToString.Trim.Replace("'", "''") & "' ", "", False, 0)

                                    If _dt_pracownikow.Rows.Count > 0 Then
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & _wiersz("Pracownik").ToString.Trim.Replace("'", "''") & "'")
                                        _Czy_Poprawny_pracownik = True
                                    End If
                                End If

                                ' Pracownik is assigned only in the branches that set this flag,
                                ' so the flag keeps the code below from using an unassigned
                                ' employee object.
                                If _Czy_Poprawny_pracownik Then
                                    Dim _czas_pracy_pracownika As OP_KALBLib.CzasPracyClass

                                    _czas_pracy_pracownika = Pracownik.CzasPracy
                                    Dim Zestawienia As OP_KALBLib.ZestawieniaCzasuPracy
                                    Dim _zestawienie As OP_KALBLib.ZestCzasuPracy

                                    Zestawienia = _czas_pracy_pracownika.Zestawienia
                                    ' AddNew appends a new summary to the employee's work-time
                                    ' collection. Existing summaries for the same period are not
                                    ' looked up, so importing the same file twice adds a second
                                    ' entry.
                                    _zestawienie = Zestawienia.AddNew

                                    _zestawienie.Okres.Od = _wiersz("data od")
                                    _zestawienie.Okres.Do = _wiersz("data do")
                                    _zestawienie.Ilosc = _wiersz("praca dni")
                                    ' Points in the hour values are turned into commas before
                                    ' Liczba_Godzin_na_HH_mm gets them; for example 7.5 is passed
                                    ' as 7,5. The same conversion is applied to each of the six
                                    ' hour columns.
                                    _zestawienie.Czas = Liczba_Godzin_na_HH_mm(_wiersz("praca godziny").ToString.Replace(".", ","))
                                    _zestawienie.CzasNoc = Liczba_Godzin_na_HH_mm(_wiersz("godziny nocne").ToString.Replace(".", ","))
                                    _zestawienie.CzasSW = Liczba_Godzin_na_HH_mm(_wiersz("praca w swieta").ToString.Replace(".", ","))
                                    _zestawienie.CzasWolne = Liczba_Godzin_na_HH_mm(_wiersz("praca w dni wolne").ToString.Replace(".", ","))
                                    _zestawienie.Nadgodziny50 = Liczba_Godzin_na_HH_mm(_wiersz("nadgodziny 50").ToString.Replace(".", ","))
                                    _zestawienie.Nadgodziny100 = Liczba_Godzin_na_HH_mm(_wiersz("nadgodziny 100").ToString.Replace(".", ","))

                                    ' Commits the new summary in this row's session. Any exception
                                    ' from the assignments above skips this save and goes to the
                                    ' Catch.
                                    JK_OPT_Sesja.Save()

                                    _wiersz("status") = "zaimportowano"

                                    ' Dates in the log are formatted as yyyy-MM-dd. CDate fails on
                                    ' an unreadable date, and that failure also goes to the Catch.
                                    Form_Status_Dodaj_Opis(_wiersz("Pracownik").ToString.Trim & " data od: " & Format(CDate(_wiersz("data od")), "yyyy-MM-dd") & " data do: " & Format(CDate(_wiersz("data do")), "yyyy-MM-dd") & " - zaimportowano.", False, "", False, False)
                                Else
                                    _wiersz("status") = "brak pracownika " & _wiersz("Pracownik").ToString.Trim & " - pominięto!"
                                    Form_Status_Dodaj_Opis("#Pbrak pracownika " & _wiersz("Pracownik").ToString.Trim & " data od: " & Format(CDate(_wiersz("data od")), "yyyy-MM-dd") & " data do: " & Format(CDate(_wiersz("data do")), "yyyy-MM-dd") & " - pominięto!", False, "", False, False)
                                End If

                                oo()

                                JK_Redukuj_Pamiec()
                            Catch ex As Exception
                                ' The exception message is kept on a second line of the status,
                                ' which is why the rows are auto-sized at the end.
                                _wiersz("status") = "pominięto!" & vbCrLf & ex.Message
                                Form_Status_Dodaj_Opis("#CBłąd! " & _wiersz("Pracownik").ToString.Trim & " data od: " & Format(CDate(_wiersz("data od")), "yyyy-MM-dd") & " data do: " & Format(CDate(_wiersz("data do")), "yyyy-MM-dd") & " - pominięto! " & vbCrLf & ex.Message, False, "", False, False)
                            End Try

                            ' Refreshes the status strip after each row, whatever the outcome.
                            TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.STOPY_16x16, "Importuję dane pracowników...", False, False)
                        Next
                    End If

                ElseIf RadioButton_Czas.Checked = True Or RadioButton_CzasPracy_Monday.Checked = True Or RadioButton_CzasPracy_XLS.Checked = True Then
                    ' Attendance modes need an hour zone from ComboBox_Strefa. Without one, no row
                    ' is touched and only the label reports it.
                    If ComboBox_Strefa.Text <> "" Then
                        For Each _wiersz As System.Data.DataRow In dt.Rows
                            ' Looks up the employee in PracEtaty with the text built for the
                            ' checked option: RB_Imie uses first name then surname, RB_Nazwisko
                            ' uses surname then first name, and otherwise PRE_Kod is used. The
                            ' same text is used for the filter and the ORDER BY, and column 0
                            ' (PRE_PraId) of the first row is taken. The file value here is not
                            ' trimmed.
                            Dim _dt_pracownikow As DataTable = Tabela_Select("PRE_PraId as PRE_PraId, " & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & " AS pre_Nazwisko_imie", "CDN.PracEtaty", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "='" & _wiersz("pracownik").ToString.Replace("'", "''") & "'", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "", False, 0)

                            If _dt_pracownikow.Rows.Count > 0 Then

                                Dim _nr_pracownika As Integer = _dt_pracownikow.Rows(0).Item(0)
                                ' The day is kept as text with midnight, for example yyyy-MM-dd
                                ' 00:00:00. It is used later as a literal in SQL.
                                Dim _data As String = Format(CDate(_wiersz("data")), "yyyy-MM-dd") & " 00:00:00"
                                Dim _wartosci As String = ""
                                Dim _czas_modyfikacji As DateTime = Now
                                Dim _strefa_uzytkownika As Integer = ComboBox_Strefa.SelectedValue
                                ' Hours are stored as datetimes on the fixed date 1899-12-30, the
                                ' OLE Automation zero date, so only the time part matters. For
                                ' example, od 07:30 becomes 1899-12-30 07:30:00.
                                Dim _od As String = "1899-12-30 " & Format(CDate(_wiersz("od")), "HH:mm:ss")
                                Dim _do As String = "1899-12-30 " & Format(CDate(_wiersz("do")), "HH:mm:ss")


                                ' Checks for overlap with existing hours of the same employee, day
                                ' and zone. An existing range overlaps when it starts before the
                                ' new end and ends after the new start. For example, existing
                                ' 08:00–16:00 against new 15:00–18:00 overlaps, but against new
                                ' 16:00–18:00 it does not, because 16:00 > 16:00 is false.
                                ' Zero-padded HH:mm text compares in time order.
                                Dim _dt_tabela_PPR As DataTable = Tabela_Select("PPR_PprId", "CDN.PracPracaDniGodz INNER JOIN CDN.PracPracaDni ON CDN.PracPracaDniGodz.PGR_PprId = CDN.PracPracaDni.PPR_PprId", "PPR_PraId = " & _nr_pracownika & " AND format(PPR_Data,'yyyy-MM-dd') = '" & Format(CDate(_data), "yyyy-MM-dd") & "' AND PGR_Strefa = " & _strefa_uzytkownika & " AND format(PGR_OdGodziny,'HH:mm') < '" & Format(CDate(_do), "HH:mm") & "' AND format(PGR_DoGodziny,'HH:mm') > '" & Format(CDate(_od), "HH:mm") & "' ", "", False, 0)

                                If _dt_tabela_PPR.Rows.Count = 0 Then


                                    ' The division and project ids stay 1 when the sheet has no
                                    ' such column or when no active record has the given code.
                                    Dim _wydzial_id As Integer = 1

                                    If _Czy_Arkusz_zawiera_Wydzial Then
                                        ' Prefixing "" turns a DBNull cell into an empty string
                                        ' before Trim, so a blank Wydział cell just finds no
                                        ' division.
                                        Dim _dt_wydzialy As DataTable = Tabela_Select("DZL_DzlId", "cdn.Dzialy", "DZL_Nieaktywny <> 1 and DZL_Kod = '" & ("" & _wiersz("Wydział")).ToString.Trim.Replace("'", "''") & "' ", "", False, 0)
                                        If _dt_wydzialy.Rows.Count > 0 Then
                                            _wydzial_id = _dt_wydzialy.Rows(0).Item("DZL_DzlId")
                                        End If
                                    End If

                                    Dim _projekt_id As Integer = 1
                                    If _Czy_Arkusz_zawiera_Projekt Then
                                        Dim _dt_projekty As DataTable = Tabela_Select("PRJ_PrjID", "CDN.DefProjekty", "PRJ_Nieaktywny <> 1 and PRJ_Kod = '" & ("" & _wiersz("Projekt")).ToString.Trim.Replace("'", "''") & "' ", "", False, 0)
                                        If _dt_projekty.Rows.Count > 0 Then
                                            _projekt_id = _dt_projekty.Rows(0).Item("PRJ_PrjID")
                                        End If
                                    End If

                                    ' Finds or creates the day header that the hour entries hang
                                    ' from. The exact datetime match works because _data always
                                    ' carries midnight.
                                    Dim _dt_praca_dni As DataTable = Tabela_Select("*", "CDN.PracPracaDni", "PPR_PraId=" & _nr_pracownika & " and PPR_Data='" & _data & "'", "", False, 0)

                                    Dim _Idek_dodanego As Integer = 0

                                    If _dt_praca_dni.Rows.Count = 0 Then
                                        ' Creates the header with source 0 and fixed operator and
                                        ' station ids. The insert returns the new PPR_PprId, which
                                        ' becomes the parent key for the hour entry.
                                        _Idek_dodanego = Tabela_Insert("CDN.PracPracaDni", "PPR_PraId, PPR_Data, PPR_OpeZalId, PPR_StaZalId, PPR_TS_Zal, PPR_OpeModId, PPR_StaModId, PPR_TS_Mod, PPR_Zrodlo", _nr_pracownika & ",convert(datetime, '" & _data & "',120),1,1,'" & _czas_modyfikacji & "',1,1,'" & _czas_modyfikacji & "',0", "PPR_PprId", "PPR_PprId", False, 0)
                                    Else
                                        _Idek_dodanego = _dt_praca_dni.Rows(0).Item("PPR_PprId")
                                    End If

                                    Dim _LP As Integer = 1
                                    ' isnull(MAX, 0) gives 0 for a day with no hours, so the first
                                    ' entry gets Lp 1. With entries 1 and 2 already there, the new
                                    ' one gets 3.
                                    Dim _dt_max_lp As DataTable = Tabela_Select("isnull(MAX(PGR_Lp),0) AS LP", "CDN.PracPracaDniGodz", "PGR_PprId = " & _Idek_dodanego, "", False, 0)
                                    If _dt_max_lp.Rows.Count > 0 Then
                                        _LP = _dt_max_lp.Rows(0).Item("LP") + 1
                                    End If

                                    ' The values follow the column order of the insert below.
                                    ' PGR_Uwagi is an empty string and PGR_OdbNadg is 1.
                                    _wartosci = (_Idek_dodanego & "," & _LP & ",'" & _od & "','" & _do & "'," & _strefa_uzytkownika & "," & _wydzial_id & "," & _projekt_id & ",'',1")

                                    ' A nonzero return from Tabela_Insert counts as success, the
                                    ' same value that is used as the new id in the header insert.
                                    If Tabela_Insert("CDN.PracPracaDniGodz", "PGR_PprId, PGR_Lp, PGR_OdGodziny, PGR_DoGodziny, PGR_Strefa, PGR_DzlId, PGR_PrjId, PGR_Uwagi, PGR_OdbNadg", _wartosci, "PGR_PgrId", "PGR_PgrId", False, 0) <> 0 Then
                                        _wiersz("status") = "zaimportowano"
                                    Else
                                        _wiersz("status") = "niepowodzenie!"
                                    End If
                                Else
                                    ' The row is skipped because of the overlap found above. No
                                    ' header or hour entry is created for it.
                                    _wiersz("status") = "pominięto!" & vbCrLf & "pokrywa się z inną obecnością"
                                End If
                            Else
                                _wiersz("status") = "pominięto!" & vbCrLf & "brak pracownika"
                            End If

                            TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.STOPY_16x16, "Importuję dane pracowników...", False, False)
                        Next
                    Else
                        Label_Ostatnio.Text = "nie wybrano strefy!"
                    End If

                ElseIf RadioButton_Kadromierz.Checked = True Then

                    ' Same zone requirement as the attendance modes above. Here each row has its
                    ' own Try, so one bad row does not stop the loop.
                    If ComboBox_Strefa.Text <> "" Then
                        For Each _wiersz As System.Data.DataRow In dt.Rows
                            Try

                                Dim _dt_pracownikow As DataTable = Tabela_Select("PRE_PraId as PRE_PraId, " & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & " AS pre_Nazwisko_imie", "CDN.PracEtaty", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "='" & _wiersz("pracownik").ToString.Replace("'", "''") & "'", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "", False, 0)

                                If _dt_pracownikow.Rows.Count > 0 Then

                                    Dim _nr_pracownika As Integer = _dt_pracownikow.Rows(0).Item(0)
                                    Dim _data As String = Format(CDate(_wiersz("data")), "yyyy-MM-dd") & " 00:00:00"
                                    Dim _wartosci As String = ""
                                    Dim _czas_modyfikacji As DateTime = Now
                                    Dim _strefa_uzytkownika As Integer = ComboBox_Strefa.SelectedValue
                                    ' Times are taken as text and not parsed. The file must
                                    ' already hold HH:mm:ss; quotes are doubled before the text
                                    ' goes into the SQL literal.
                                    Dim _od As String = "1899-12-30 " & _wiersz("od").ToString.Replace("'", "''")
                                    ' 24:00:00 is not a valid time of day for SQL datetime, so a
                                    ' shift ending at midnight is stored as 00:00:00 on the base
                                    ' date. The comparison throws on an empty cell, and that goes
                                    ' to the row's Catch.
                                    Dim _do As String = "1899-12-30 " & IIf(_wiersz("do") = "24:00:00", "00:00:00", _wiersz("do").ToString.Replace("'", "''"))


                                    ' Unlike the attendance branch, no overlap query runs here;
                                    ' each row adds a new hour entry under the day header, found
                                    ' or created as above.
                                    Dim _dt_tabela_PPR As DataTable = Tabela_Select("*", "CDN.PracPracaDni", "PPR_PraId=" & _nr_pracownika & " and PPR_Data='" & _data & "'", "", False, 0)
                                    Dim _Idek_dodanego As Integer = 0

                                    If _dt_tabela_PPR.Rows.Count = 0 Then
                                        _Idek_dodanego = Tabela_Insert("CDN.PracPracaDni", "PPR_PraId, PPR_Data, PPR_OpeZalId, PPR_StaZalId, PPR_TS_Zal, PPR_OpeModId, PPR_StaModId, PPR_TS_Mod, PPR_Zrodlo", _nr_pracownika & ",'" & _data & "',1,1,'" & _czas_modyfikacji & "',1,1,'" & _czas_modyfikacji & "',0", "PPR_PprId", "PPR_PprId", False, 0)
                                    Else
                                        _Idek_dodanego = _dt_tabela_PPR.Rows(0).Item("PPR_PprId")
                                    End If

                                    Dim _LP As Integer = 1
                                    Dim _dt_max_lp As DataTable = Tabela_Select("isnull(MAX(PGR_Lp),0) AS LP", "CDN.PracPracaDniGodz", "PGR_PprId = " & _Idek_dodanego, "", False, 0)
                                    If _dt_max_lp.Rows.Count > 0 Then
                                        _LP = _dt_max_lp.Rows(0).Item("LP") + 1
                                    End If

                                    ' The division and project are always 1 in this mode. Only the
                                    ' zone comes from ComboBox_Strefa.
                                    _wartosci = (_Idek_dodanego & "," & _LP & ",'" & _od & "','" & _do & "'," & _strefa_uzytkownika & ",1,1,'',1")

                                    If Tabela_Insert("CDN.PracPracaDniGodz", "PGR_PprId, PGR_Lp, PGR_OdGodziny, PGR_DoGodziny, PGR_Strefa, PGR_DzlId, PGR_PrjId, PGR_Uwagi, PGR_OdbNadg", _wartosci, "PGR_PgrId", "PGR_PgrId", False, 0) <> 0 Then
                                        _wiersz("status") = "zaimportowano"
                                    Else
                                        _wiersz("status") = "niepowodzenie!"
                                    End If

                                Else
                                    _wiersz("status") = "pominięto!" & vbCrLf & "brak pracownika"
                                End If

                                TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.STOPY_16x16, "Importuję dane pracowników...", False, False)
                            Catch ex As Exception
                                ' On failure the status keeps the exception text and the error is
                                ' also written to the log file.
                                oo()
                                _wiersz("status") = "pominięto!" & vbCrLf & ex.Message
                                LOG_Zapisz_do_LOGu("Błąd! (RadioButton_Kadromierz) => " & ex.Message, "", "Ścieżka do plików LOG")
                            End Try

                            ' Lets the form repaint between rows, since the whole import runs on
                            ' the UI thread.
                            Application.DoEvents()
                        Next
                    Else
                        Label_Ostatnio.Text = "nie wybrano strefy!"
                    End If

                ElseIf RadioButton_ZmianaStrefyPracy.Checked = True Then
                    ' Zone-change mode needs the COM login only to get Pracownik.ID. The change
                    ' itself is a direct SQL update.
                    If JK_CDN_Logowanie_OPT("KB;PK", TSCB_Wielofirmowosc, New CDNBase.Application, JK_OPT_Login, False, Nothing, False) Then
                        ' Tells which file format a combined employee column holds. It is read
                        ' once, before the loop, and only used when RB_Laczona is checked.
                        Dim _kolumna_ze_wskaznikiem_pracownika As String = JK_Rejestry.Rejestr_Odczytaj("Rodzaj kolumny łączonej (Akronim/Kod pracownika)", False).ToString.Trim

                        For Each _wiersz As System.Data.DataRow In dt.Rows
                            Try
                                ' A new session is created for each row, matching the summary
                                ' mode.
                                JK_OPT_Sesja = JK_OPT_Login.CreateSession

                                Dim Pracownicy As CDNPrac.Pracownicy = JK_OPT_Sesja.CreateObject("CDN.Pracownicy")
                                Dim Pracownik As CDNPrac.Pracownik

                                Dim _Czy_Poprawny_pracownik As Boolean = False

                                ' A registry value other than the three Case labels matches
                                ' nothing, so every row ends as brak pracownika.
                                If RB_Laczona.Checked = True And _kolumna_ze_wskaznikiem_pracownika <> "pojedyncza kolumna" Then
                                    Select Case _kolumna_ze_wskaznikiem_pracownika
                                        Case "Imię + Nazwisko"
                                            Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Imie1) + N' ' + rtrim(PRI_Nazwisko) = '" & _wiersz("Pracownik").ToString.Trim.Replace("'", "''") & "'", "", False, 0)

                                            If _dt_pracownikow.Rows.Count > 0 Then
                                                Pracownik = Pracownicy.Item("PRA_Kod = '" & _dt_pracownikow.Rows(0).Item("Pracownik") & "'")
                                                _Czy_Poprawny_pracownik = True
                                            End If
                                        Case "Nazwisko + Imię"
                                            Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Nazwisko) + N' ' + rtrim(PRI_Imie1) = '" & _wiersz("Pracownik").ToString.Trim.Replace("'", "''") & "'", "", False, 0)

                                            If _dt_pracownikow.Rows.Count > 0 Then
                                                Pracownik = Pracownicy.Item("PRA_Kod = '" & _dt_pracownikow.Rows(0).Item("Pracownik") & "'")
                                                _Czy_Poprawny_pracownik = True
                                            End If
                                        Case "Nazwisko + Imię + DataUrodzenia"
                                            ' Joins employment records to get the birth date.
                                            ' CONVERT style 120 cut to 10 characters gives
                                            ' yyyy-mm-dd, so the file value must be surname, first
                                            ' name and birth date separated by single spaces.
                                            Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx INNER JOIN CDN.PracEtaty ON CDN.Pracidx.PRI_PraId = CDN.PracEtaty.PRE_PraId", "rtrim(PRI_Nazwisko) + N' ' + rtrim(PRI_Imie1) + N' ' + (CONVERT(nvarchar(10), CDN.PracEtaty.PRE_DataUr, 120)) = '" & _wiersz("Pracownik").ToString.Trim.Replace("'", "''") & "'", "", False, 0)

                                            If _dt_pracownikow.Rows.Count > 0 Then
                                                Pracownik = Pracownicy.Item("PRA_Kod = '" & _dt_pracownikow.Rows(0).Item("Pracownik") & "'")
                                                _Czy_Poprawny_pracownik = True
                                            End If
                                    End Select

                                    oo()
                                ElseIf RB_Nazwisko.Checked = True Then

                                    Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Nazwisko) + N' ' + rtrim(PRI_Imie1) = '" & _wiersz("pracownik").ToString.Trim.Replace("'", "''") & "'", "", False, 0)

                                    If _dt_pracownikow.Rows.Count > 0 Then
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & _dt_pracownikow.Rows(0).Item("Pracownik") & "'")
                                        _Czy_Poprawny_pracownik = True
                                    End If
                                ElseIf RB_Imie.Checked = True Then
                                    Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "rtrim(PRI_Imie1) + N' ' + rtrim(PRI_Nazwisko) = '" & _wiersz("pracownik").ToString.Trim.Replace("'", "''") & "'", "", False, 0)

                                    If _dt_pracownikow.Rows.Count > 0 Then
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & _dt_pracownikow.Rows(0).Item("Pracownik") & "'")
                                        _Czy_Poprawny_pracownik = True
                                    End If
                                Else
                                    Dim _dt_pracownikow As DataTable = Tabela_Select("PRI_Kod as Pracownik", "CDN.Pracidx", "PRi_Kod = '" & _wiersz("Pracownik").ToString.Trim.Replace("'", "''") & "' ", "", False, 0)

                                    If _dt_pracownikow.Rows.Count > 0 Then
                                        Pracownik = Pracownicy.Item("PRA_Kod = '" & _wiersz("Pracownik").ToString.Trim.Replace("'", "''") & "'")
                                        _Czy_Poprawny_pracownik = True
                                    End If
                                End If

                                If _Czy_Poprawny_pracownik Then

                                    ' The new zone is looked up by its short name from the nowa
                                    ' strefa column. The first matching DST_DstId is used.
                                    Dim _dt_strefy As DataTable = Tabela_Select("DST_DstId, DST_Nazwa", "CDN.DefinicjeStref", "DST_Akronim = '" & _wiersz("nowa strefa").ToString.Replace("'", "''") & "'", "", False, 0)

                                    If _dt_strefy.Rows.Count > 0 Then

                                        ' Moves every planned hour entry of that employee's plan
                                        ' day into the new zone. A positive affected-row count
                                        ' means success. Zero means no plan exists for that day,
                                        ' which is reported separately from a missing zone or
                                        ' employee.
                                        If Tabela_WykonajPolecenie("UPDATE CDN.PracPlanDniGodz SET PGL_Strefa = " & _dt_strefy.Rows(0).Item("DST_DstId") & " FROM CDN.PracPlanDniGodz INNER JOIN CDN.PracPlanDni ON CDN.PracPlanDniGodz.PGL_PplId = CDN.PracPlanDni.PPL_PplId WHERE (CDN.PracPlanDni.PPL_PraId = " & Pracownik.ID & ") AND (CDN.PracPlanDni.PPL_Data = CONVERT(DATETIME, '" & Format(CDate(_wiersz("data")), "yyyy-MM-dd") & "', 102))", False, 0) > 0 Then
                                            _wiersz("status") = "zaimportowano"
                                            Form_Status_Dodaj_Opis(_wiersz("Pracownik").ToString.Trim & " data: " & Format(CDate(_wiersz("data")), "yyyy-MM-dd") & " - zaimportowano.", False, "", False, False)
                                        Else
                                            _wiersz("status") = "brak zaplanowanego dnia pracy " & _wiersz("data").ToString.Trim & " - pominięto!"
                                            Form_Status_Dodaj_Opis("#Pbrak zaplanowanego dnia pracy " & _wiersz("data").ToString.Trim & " - pominięto!", False, "", False, False)
                                        End If

                                    Else
                                        _wiersz("status") = "brak strefy " & _wiersz("nowa strefa").ToString.Trim & " - pominięto!"
                                        Form_Status_Dodaj_Opis("#Pbrak strefy " & _wiersz("nowa strefa").ToString.Trim & " - pominięto!", False, "", False, False)
                                    End If
                                Else
                                    _wiersz("status") = "brak pracownika " & _wiersz("Pracownik").ToString.Trim & " - pominięto!"
                                    Form_Status_Dodaj_Opis("#Pbrak pracownika " & _wiersz("Pracownik").ToString.Trim & " data: " & Format(CDate(_wiersz("data")), "yyyy-MM-dd") & " - pominięto!", False, "", False, False)
                                End If

                                JK_Redukuj_Pamiec()
                            Catch ex As Exception
                                _wiersz("status") = "pominięto!" & vbCrLf & ex.Message
                                Form_Status_Dodaj_Opis("#CBłąd! " & _wiersz("Pracownik").ToString.Trim & " data: " & Format(CDate(_wiersz("data")), "yyyy-MM-dd") & " - pominięto! " & vbCrLf & ex.Message, False, "", False, False)
                            End Try

                            TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.STOPY_16x16, "Importuję dane pracowników...", False, False)
                        Next
                    End If

                ElseIf RadioButton_CzasPracy_ROGER.Checked Then

                    ' Wczytaj dane o stefach (mamy tutaj Id strefy)
                    Dim _dt_strefy As DataTable = Tabela_Select("DST_DstId, DST_Akronim", "CDN.DefinicjeStref", "", "", False, 0)
                    Dim _wiersze_strefa As DataRow()

                    ' Wczytaj mapowanie stref Roger/Optima
                    Dim _Strefy_Optima As New Dictionary(Of String, Integer)
                    ' The setting holds pairs of external and local zone names, separated by ;,
                    ' with pairs separated by #. For example, biuro;PODST#hala;NOC maps biuro to
                    ' the DST_DstId of PODST and hala to that of NOC.
                    Dim _parametr As String = JK_Rejestry.Rejestr_Odczytaj("ROGER - Mapowanie stref pracy (<1 strefa Roger>;<strefa Optima>#<2 strefa Roger>;<strefa Optima>#...", False).ToString.Trim

                    Dim _parametr_splitted As String() = _parametr.Split("#")

                    For Each _mapowanie_stref In _parametr_splitted

                        ' Entries without ; are ignored. Keys are lower-cased, and a repeated key
                        ' keeps its first mapping because ContainsKey blocks the second Add.
                        If _mapowanie_stref.Contains(";") AndAlso _Strefy_Optima.ContainsKey(_mapowanie_stref.Split(";")(0).ToLower) = False Then

                            _wiersze_strefa = _dt_strefy.Select(" DST_Akronim = '" & _mapowanie_stref.Split(";")(1) & "' ")
                            If _wiersze_strefa.Length > 0 Then
                                _Strefy_Optima.Add(_mapowanie_stref.Split(";")(0).ToLower, _wiersze_strefa(0).Item("DST_DstId"))
                            Else
                                ' When the local short name is not found, the key still maps to
                                ' zone id 2, the same fallback used for unmapped rows.
                                _Strefy_Optima.Add(_mapowanie_stref.Split(";")(0).ToLower, 2)
                            End If

                        End If

                    Next

                    For Each _wiersz As System.Data.DataRow In dt.Rows

                        ' Each row calls DoEvents twice, before and after its work, so the form
                        ' stays responsive during long files.
                        Application.DoEvents()
                        Try
                            Dim _dt_pracownikow As DataTable = Tabela_Select("PRE_PraId as PRE_PraId, " & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & " AS pre_Nazwisko_imie", "CDN.PracEtaty", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "='" & _wiersz("pracownik").ToString.Replace("'", "''") & "'", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "", False, 0)

                            If _dt_pracownikow.Rows.Count > 0 Then

                                Dim _nr_pracownika As Integer = _dt_pracownikow.Rows(0).Item(0)
                                Dim _data As String = Format(CDate(_wiersz("data")), "yyyy-MM-dd") & " 00:00:00"
                                Dim _wartosci As String = ""
                                Dim _czas_modyfikacji As DateTime = Now

                                Dim _strefa_uzytkownika As Integer = 2
                                ' TryGetValue writes 0 into the out argument when the key is
                                ' missing, so the fallback 2 has to be set again after a failed
                                ' lookup. The file's zone is lower-cased to match the keys.
                                If _Strefy_Optima.TryGetValue(_wiersz("strefa").ToString.ToLower, _strefa_uzytkownika) = False Then
                                    _strefa_uzytkownika = 2
                                End If

                                Dim _od As String = "1899-12-30 " & _wiersz("od").ToString.Replace("'", "''")
                                Dim _do As String = "1899-12-30 " & IIf(_wiersz("do") = "24:00:00", "00:00:00", _wiersz("do").ToString.Replace("'", "''"))


                                Dim _dt_tabela_PPR As DataTable = Tabela_Select("*", "CDN.PracPracaDni", "PPR_PraId=" & _nr_pracownika & " and PPR_Data='" & _data & "'", "", False, 0)
                                Dim _Idek_dodanego As Integer = 0

                                If _dt_tabela_PPR.Rows.Count = 0 Then
                                    _Idek_dodanego = Tabela_Insert("CDN.PracPracaDni", "PPR_PraId, PPR_Data, PPR_OpeZalId, PPR_StaZalId, PPR_TS_Zal, PPR_OpeModId, PPR_StaModId, PPR_TS_Mod, PPR_Zrodlo", _nr_pracownika & ",'" & _data & "',1,1,'" & _czas_modyfikacji & "',1,1,'" & _czas_modyfikacji & "',0", "PPR_PprId", "PPR_PprId", False, 0)
                                Else
                                    _Idek_dodanego = _dt_tabela_PPR.Rows(0).Item("PPR_PprId")
                                End If

                                Dim _LP As Integer = 1

                                Dim _dt_max_lp As DataTable = Tabela_Select("isnull(MAX(PGR_Lp),0) AS LP", "CDN.PracPracaDniGodz", "PGR_PprId = " & _Idek_dodanego, "", False, 0)
                                If _dt_max_lp.Rows.Count > 0 Then
                                    _LP = _dt_max_lp.Rows(0).Item("LP") + 1
                                End If

                                _wartosci = (_Idek_dodanego & "," & _LP & ",'" & _od & "','" & _do & "'," & _strefa_uzytkownika & ",1,1,'',1")

                                ' Skips a row whose exact start, end and zone already exist under
                                ' the same day header, so re-importing the same file does not
                                ' duplicate hours. Overlapping but different ranges are still
                                ' inserted.
                                Dim _dt_czy_jest As DataTable = Tabela_Select("PGR_PprId", "CDN.PracPracaDniGodz", " PGR_PprId = " & _Idek_dodanego & " and PGR_OdGodziny = '" & _od & "' and PGR_DoGodziny = '" & _do & "' and PGR_Strefa = " & _strefa_uzytkownika, "", False, 0)


                                If _dt_czy_jest.Rows.Count = 0 Then
                                    If Tabela_Insert("CDN.PracPracaDniGodz", "PGR_PprId, PGR_Lp, PGR_OdGodziny, PGR_DoGodziny, PGR_Strefa, PGR_DzlId, PGR_PrjId, PGR_Uwagi, PGR_OdbNadg", _wartosci, "PGR_PgrId", "PGR_PgrId", False, 0) <> 0 Then
                                        _wiersz("status") = "zaimportowano"
                                    Else
                                        _wiersz("status") = "niepowodzenie!"
                                    End If
                                Else
                                    _wiersz("status") = "był taki zapis!"
                                End If

                            Else
                                _wiersz("status") = "pominięto!" & vbCrLf & "brak pracownika"
                            End If

                        Catch ex As Exception
                            ' In this mode the exception is only logged; the row's status is not
                            ' changed.
                            oo()
                            LOG_Zapisz_do_LOGu("Błąd! (RadioButton_CzasPracy_ROGER) => " & ex.Message, "", "Ścieżka do plików LOG")
                        End Try

                        Application.DoEvents()


                        TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.STOPY_16x16, "Importuję dane pracowników...", False, False)
                    Next

                ElseIf RadioButton_Nieobecnosci.Checked = True Or RadioButton_Nieobecnosci_Roger.Checked = True Then
                    For Each _wiersz As System.Data.DataRow In dt.Rows
                        Application.DoEvents()

                        Dim _dt_pracownikow As DataTable = Tabela_Select("PRE_PraId as PRE_PraId, " & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & " AS pre_Nazwisko_imie", "CDN.PracEtaty", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "='" & _wiersz("pracownik").ToString.Replace("'", "''") & "'", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "", False, 0)

                        If _dt_pracownikow.Rows.Count > 0 Then

                            ' The absence type is matched by its full name among active types.
                            ' Only the first match's TNB_TnbId is used.
                            Dim _dt_nieobecnosci As DataTable = Tabela_Select("TNB_TnbId, TNB_Akronim, TNB_Nazwa", "CDN.TypNieobec", "TNB_Nieaktywny=0 and TNB_Nazwa='" & _wiersz("nieobecność").ToString.Replace("'", "''") & "'", "TNB_Nazwa", False, 0)


                            If _dt_nieobecnosci.Rows.Count > 0 Then

                                Dim _Nr_pracownika As Integer = _dt_pracownikow.Rows(0).Item(0)
                                Dim _czas_modyfikacji As DateTime = Now

                                Dim _Nr_nieobecnosci As Integer = _dt_nieobecnosci.Rows(0).Item("TNB_TnbId")
                                ' The absence period and the document period are both built from
                                ' the od and do cells, as whole days at midnight.
                                Dim _Okres_od As String = Format(CDate(_wiersz.Item("od")), "yyyy-MM-dd") & " 00:00:00"
                                Dim _Okres_do As String = Format(CDate(_wiersz.Item("do")), "yyyy-MM-dd") & " 00:00:00"

                                Dim _Dok_od As String = Format(CDate(_wiersz.Item("od")), "yyyy-MM-dd") & " 00:00:00"
                                Dim _Dok_do As String = Format(CDate(_wiersz.Item("do")), "yyyy-MM-dd") & " 00:00:00"


                                Dim _IdStref As Integer = 1
                                Dim _IdWydzialu As Integer = 1


                                ' Builds a call to the stored procedure
                                ' CDN.PracModyfikujNieobecnosc, with arguments in positional
                                ' order: employee, modification time, NULL, type, period, a fixed
                                ' description and number, document period, an empty string, zone 1
                                ' and division 1.
                                Dim _sql_dodaj_nieobecnosc As String = "exec CDN.PracModyfikujNieobecnosc   " & _
                                    _Nr_pracownika & _
                                    ",'" & _czas_modyfikacji & "'" & _
                                    ",NULL" & _
                                    "," & _Nr_nieobecnosci & _
                                    ",'" & _Okres_od & "'" & _
                                    ",'" & _Okres_do & "'" & _
                                    ",'Zapis powstał przy użyciu Import DorreLor',22" & _
                                    ",'" & _Dok_od & "'" & _
                                    ",'" & _Dok_do & "'" & _
                                    ",''" & _
                                    "," & _IdStref & _
                                    "," & _IdWydzialu

                                ' The string returned by Tabela_WykonajPolecenie_Message, called
                                ' with the two status texts, becomes the row status directly.
                                _wiersz("status") = Tabela_WykonajPolecenie_Message(_sql_dodaj_nieobecnosc, False, "zaimportowano", "niepowodzenie!", True)
                            Else
                                _wiersz("status") = "pominięto!" & vbCrLf & "brak nieobecności"
                            End If

                        Else
                            _wiersz("status") = "pominięto!" & vbCrLf & "brak pracownika (" & _wiersz("pracownik") & ")"
                        End If

                        TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.STOPY_16x16, "Importuję dane pracowników...", False, False)
                    Next

                ElseIf RadioButton_Stawki.Checked = True Then

                    For Each _wiersz As System.Data.DataRow In dt.Rows

                        ' TOP (1) with PRE_PreId DESC picks the newest employment record. The
                        ' match uses the pracownik column in name modes and the akronim column in
                        ' code mode.
                        Dim _dt_pracownikow_Pre As DataTable = Tabela_Select("TOP (1) PRE_PreId", "CDN.PracEtaty", IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "='" & IIf(RB_Nazwisko.Checked Or RB_Imie.Checked, _wiersz("pracownik"), _wiersz("akronim")).ToString.Replace("'", "''") & "'", "PRE_PreId DESC", False, 0)

                        If _dt_pracownikow_Pre.Rows.Count > 0 Then
                            ' The rate is read from the fourth column by position, not by name. A
                            ' comma is turned into a point and the value is parsed with the
                            ' invariant culture; for example, 25,50 becomes 25.5 and is written
                            ' back as 25.5 through the round-trip format R.
                            Dim _stawka As Double
                            If Double.TryParse(_wiersz(3).ToString.Replace(",", "."), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, _stawka) AndAlso _
                               Tabela_WykonajPolecenie("update TOP (1) cdn.pracetaty set PRE_ETAStawka = " & _stawka.ToString("R", System.Globalization.CultureInfo.InvariantCulture) & " where pre_preid = " & _dt_pracownikow_Pre.Rows(0).Item("PRE_PreId"), False, 0) = 1 Then
                                ' Success needs both a parsed rate and exactly one updated row. A
                                ' failed parse or any other row count also yields the brak
                                ' pracownika status.
                                _wiersz("status") = "zaimportowano"
                            Else
                                _wiersz("status") = "pominięto!" & vbCrLf & "brak pracownika"
                            End If
                        Else
                            _wiersz("status") = "pominięto!" & vbCrLf & "brak pracownika"
                        End If

                        TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.STOPY_16x16, "Importuję dane pracowników...", False, False)
                    Next

                ElseIf RadioButton_Diety.Checked = True Then

                    ' The allowance mode keeps one session for the whole loop and opens a fresh
                    ' one after every successful save.
                    If JK_CDN_Logowanie_OPT("KB;PK", TSCB_Wielofirmowosc, New CDNBase.Application, JK_OPT_Login, False, Nothing, False) Then
                        JK_OPT_Sesja = JK_OPT_Login.CreateSession

                        Dim licznik As Integer = 0

                        Form_Status_Dodaj_Opis_Debug("przed odczytaniem parametrów.", False, "", False)

                        ' Three registry switches choose how allowances are grouped. A single
                        ' monthly entry per employee wins over one entry per country, and grouping
                        ' by country wins over a new entry per row. The third switch decides
                        ' whether a new grouped entry covers the whole month or one day.
                        Dim _Czy_Sumowac_do_jednej_pozycji As Boolean = (JK_Rejestry.Rejestr_Odczytaj("Czy sumować diety do jednej pozycji dla pracownika <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK")
                        Dim _Czy_Sumowac_diety_wg_kraju As Boolean = (JK_Rejestry.Rejestr_Odczytaj("Czy sumować diety wg kraju dla pracownika <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK")
                        Dim _Czy_zapisywac_jako_osobne_zapisy As Boolean = (JK_Rejestry.Rejestr_Odczytaj("Czy import diet zapisywać jako cały miesiąc czy jako osobne zapisy", False).ToString.Trim.ToUpper = "jako osobne zapisy".ToUpper)

                        Dim _Atrybut_wiazacy_pracownika_z_plikiem As String = JK_Rejestry.Rejestr_Odczytaj("Atrybut wiążący pracownika z plikiem", False).ToString.Trim
                        Dim _Nazwa_kolumny_diet_kierowcow As String = JK_Rejestry.Rejestr_Odczytaj("Nazwa kolumny diet kierowców", False).ToString.Trim

                        Form_Status_Dodaj_Opis_Debug("jest po odczytaniu parametrów.", False, "", False)

                        Dim _Hashmapa_kraje As New Dictionary(Of String, String)

                        ' Maps upper-cased country names to country codes, so the Kraj cell can be
                        ' given as a name. A duplicate name would make Add throw, ending the whole
                        ' save in the outer Catch.
                        For Each kraj As DataRow In Tabela_Select("Kra_Nazwa, Kra_Kod", "CDN.Kraje", "", "", True, 0).Rows
                            _Hashmapa_kraje.Add(kraj.Item("Kra_Nazwa").trim.ToUpper, kraj.Item("Kra_Kod").trim.ToUpper)
                        Next

                        Form_Status_Dodaj_Opis_Debug("Liczba pracowników do przeniesienia: " & dt.Rows.Count, False, "", False)

                        For Each wiersz As DataRow In dt.Rows

                            licznik += 1
                            ' Messages are pumped only after every 11th row: the counter reaches
                            ' 11, DoEvents runs and the counter drops back to 0.
                            If licznik > 10 Then
                                Application.DoEvents()
                                licznik = 0
                            End If


                            TSL_Status.Text = wiersz("pracownik").ToString.Trim

                            Form_Status_Dodaj_Opis_Debug("Czy odszukanie wg atrybutu: " & IIf(RB_Atrybut.Checked = True, "Tak", "Nie"), False, "", False)

                            Dim _dtab_pracownicy As DataTable
                            ' Matching by attribute looks for an attribute of the class named in
                            ' the registry whose historic value equals the file's pracownik cell.
                            ' The employment record must cover the first day of the okres month;
                            ' the newest record wins.
                            If RB_Atrybut.Checked = True Then
                                Form_Status_Dodaj_Opis_Debug("Okres: " & Format(JK_Data_Parse(wiersz("okres"), ""), "yyyy-MM-01"), False, "", False)
                                _dtab_pracownicy = Tabela_Select(" top(1) PRE_PraId as PRE_PraId, RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)  + ' ' + RTRIM(PRE_Imie2) AS pre_Nazwisko_imie", _
                                                                 "CDN.OAtrybuty INNER JOIN CDN.OAtrybutyKlasy ON CDN.OAtrybuty.OAT_AtkId = CDN.OAtrybutyKlasy.ATK_AtkId INNER JOIN CDN.PracEtaty ON CDN.OAtrybuty.OAT_PrcId = CDN.PracEtaty.PRE_PraId INNER JOIN CDN.OAtrybutyHist ON CDN.OAtrybuty.OAT_OatId = CDN.OAtrybutyHist.ATH_OatId ", _
                                                               "(ATH_Wartosc = N'" & wiersz("pracownik").ToString.Replace("'", "''") & "') and (ATK_Nazwa = N'" & _Atrybut_wiazacy_pracownika_z_plikiem & "') and convert(date,'" & Format(JK_Data_Parse(wiersz("okres"), ""), "yyyy-MM-01") & "',120) between PRE_DataOd and PRE_DataDo ", "PRE_PreId desc, RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", False, 0)
                            Else
                                _dtab_pracownicy = Tabela_Select("PRE_PraId as PRE_PraId, " & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & " AS pre_Nazwisko_imie", "CDN.PracEtaty", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "='" & wiersz("pracownik").ToString.Replace("'", "''") & "'", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "", False, 0)
                            End If
                            Form_Status_Dodaj_Opis_Debug("Odnaleziono pracowników: " & _dtab_pracownicy.Rows.Count, False, "", False)

                            If _dtab_pracownicy.Rows.Count > 0 Then
                                Form_Status_Dodaj_Opis_Debug("Znalazłem pracownika: " & _dtab_pracownicy.Rows(0).Item("pre_Nazwisko_imie").ToString.Trim, False, "", False)

                                Dim _klasa_atrybutow_pracownika As OP_KALB2Lib.KlasaAtrybutowClass = New OP_KALB2Lib.KlasaAtrybutowClass
                                Try
                                    Dim dPracownicy As CDNPrac.Pracownicy = JK_OPT_Sesja.CreateObject("CDN.Pracownicy")
                                    Dim dPracownik As CDNPrac.Pracownik = New CDNPrac.PracownikClass

                                    ' The matched text, cut to its first 20 characters, is used as
                                    ' the PRA_Kod filter for the COM employee object.
                                    dPracownik = dPracownicy.Item("PRA_Kod = '" & Mid(_dtab_pracownicy.Rows(0).Item("pre_Nazwisko_imie").ToString.Trim, 1, 20) & "'")

                                    Dim dDieta As CDNPrac.PracDieta = New CDNPrac.PracDietaClass

                                    ' Both bounds come from the same okres cell, so they start out
                                    ' equal.
                                    Dim _Okres_od As Date = JK_Data_Parse(wiersz("okres"), "").Value
                                    Dim _Okres_do As Date = JK_Data_Parse(wiersz("okres"), "").Value

                                    If _Czy_Sumowac_do_jednej_pozycji Then
                                        Try
                                            ' Looks for this employee's entry with an empty
                                            ' country in the same year and month as okres, so each
                                            ' row's amount is added onto one monthly total.
                                            Dim _dt_Diety_pracownika As DataTable = Tabela_Select("pdi_pdiid", "CDN.PracDiety", "PDI_PraId = " & dPracownik.ID & " and PDI_Kraj = ''  and  year(PDI_OkresOd) = " & Year(_Okres_od) & " and month(PDI_OkresOd) = " & Month(_Okres_od) & " ", "", False, 0)

                                            If _dt_Diety_pracownika.Rows.Count > 0 Then
                                                dDieta = dPracownik.PracDiety.Item(" pdi_pdiid= " & _dt_Diety_pracownika.Rows(0).Item("pdi_pdiid"))
                                            Else
                                                dDieta = dPracownik.PracDiety.AddNew
                                                dDieta.Kraj = ""

                                                If _Czy_zapisywac_jako_osobne_zapisy Then
                                                    ' As separate records, the day of month is the
                                                    ' number of the employee's allowances plus one. With
                                                    ' 3 existing entries, the new one falls on day 04
                                                    ' and starts and ends on that day.
                                                    dDieta.OkresOd = Format(_Okres_od, "yyyy-MM-" & Format(dPracownik.PracDiety.Count + 1, "00"))
                                                    dDieta.OkresDo = dDieta.OkresOd
                                                Else
                                                    dDieta.OkresOd = Format(_Okres_od, "yyyy-MM-01")
                                                    ' The last day of the month comes from the first day
                                                    ' of the next month minus one day. For a February
                                                    ' okres in a leap year this gives 29.
                                                    dDieta.OkresDo = Format(_Okres_od, "yyyy-MM-" & Format(CDate(Format(_Okres_od.AddMonths(1), "yyyy-MM-01")).AddDays(-1), "dd"))
                                                End If

                                            End If
                                        Catch ex As Exception
                                            ' If the lookup fails, the error is logged and a new
                                            ' one-day entry is created the same way as in the
                                            ' separate-records case.
                                            LOG_Zapisz_do_LOGu("Błąd! => (Zapis_Danych - RB_Diety) " & ex.Message, "", "Ścieżka do plików LOG")
                                            dDieta = dPracownik.PracDiety.AddNew
                                            dDieta.Kraj = ""
                                            dDieta.OkresOd = Format(_Okres_od, "yyyy-MM-" & Format(dPracownik.PracDiety.Count + 1, "00"))
                                            dDieta.OkresDo = dDieta.OkresOd
                                        End Try

                                    ElseIf _Czy_Sumowac_diety_wg_kraju Then
                                        ' An unknown country name makes the dictionary lookup
                                        ' throw KeyNotFoundException. It is caught below, logged,
                                        ' and the row gets no status.
                                        Dim _dt_Diety_pracownika As DataTable = Tabela_Select("pdi_pdiid", "CDN.PracDiety", "PDI_PraId = " & dPracownik.ID & " and PDI_Kraj = '" & _Hashmapa_kraje(wiersz("Kraj").ToString.Trim.ToUpper) & "'  and  year(PDI_OkresOd) = " & Year(_Okres_od) & " and month(PDI_OkresOd) = " & Month(_Okres_od) & " ", "", False, 0)

                                        If _dt_Diety_pracownika.Rows.Count > 0 Then
                                            dDieta = dPracownik.PracDiety.Item(" pdi_pdiid= " & _dt_Diety_pracownika.Rows(0).Item("pdi_pdiid"))
                                        Else
                                            dDieta = dPracownik.PracDiety.AddNew
                                            dDieta.Kraj = _Hashmapa_kraje(wiersz("Kraj").ToString.Trim.ToUpper)
                                            If _Czy_zapisywac_jako_osobne_zapisy Then
                                                dDieta.OkresOd = Format(_Okres_od, "yyyy-MM-" & Format(dPracownik.PracDiety.Count + 1, "00"))
                                                dDieta.OkresDo = dDieta.OkresOd
                                            Else
                                                dDieta.OkresOd = Format(_Okres_od, "yyyy-MM-01")
                                                dDieta.OkresDo = Format(_Okres_od, "yyyy-MM-" & Format(CDate(Format(_Okres_od.AddMonths(1), "yyyy-MM-01")).AddDays(-1), "dd"))
                                            End If
                                        End If
                                    Else
                                        dDieta = dPracownik.PracDiety.AddNew
                                        dDieta.Kraj = _Hashmapa_kraje(wiersz("Kraj").ToString.Trim.ToUpper)

                                        ' Because both bounds came from the same okres value, the
                                        ' comparison is false and OkresDo is the okres date
                                        ' itself.
                                        dDieta.OkresDo = Format(IIf(_Okres_od > _Okres_do, CDate(Format(_Okres_od, "yyyy-MM-01")).AddMonths(1).AddDays(-1), _Okres_do), "yyyy-MM-dd")
                                        dDieta.OkresOd = _Okres_od
                                    End If

                                    ' The amount comes from the column named dod followed by the
                                    ' registry column name. It is added, not assigned, so the
                                    ' grouped modes build a running total on a reused entry.
                                    dDieta.KwotaDiety += wiersz("dod " & _Nazwa_kolumny_diet_kierowcow).ToString.Replace(".", ",")

                                    JK_OPT_Sesja.Save()

                                    wiersz("status") = "zaimportowano"
                                    Form_Status_Dodaj_Opis(wiersz("pracownik").ToString.Trim & " okres od: " & Format(_Okres_od, "yyyy-MM-dd") & " okres do: " & Format(_Okres_do, "yyyy-MM-dd") & " kraj: " & wiersz("Kraj") & " - zaimportowano.", False, "", False, False)

                                    ' A fresh session after each save keeps later rows from
                                    ' working in a session that has already been saved.
                                    JK_OPT_Sesja = JK_OPT_Login.CreateSession
                                Catch ex As Exception
                                    LOG_Zapisz_do_LOGu("Błąd! => (Zapis_Danych - RB_Diety) szukany PRA_Kod = '" & wiersz("pracownik").ToString.Trim & "' " & ex.Message, "", "Ścieżka do plików LOG")
                                    Form_Status_Dodaj_Opis("#CBłąd importu diety: " & ex.Message, False, "", False, False)
                                End Try
                            Else
                                Form_Status_Dodaj_Opis("#Pbrak pracownika " & wiersz("pracownik").ToString.Trim & " - pominięto!", False, "", False, False)
                            End If
                        Next
                        JK_Redukuj_Pamiec()
                    Else
                        Label_Ostatnio.Text = _Bledy_Ostatni_Komunikat
                    End If

                    ' Logged and shown even when the login failed and no row was processed.
                    Form_Status_Dodaj_Opis("#ZKoniec importu.", False, "", False, False)
                    TSL_Status.Text = "Koniec importu."

                Else
                    ' Column list for the additions header. The tab characters are plain
                    ' whitespace inside the SQL text.
                    Dim _premie_kolumny As String = "DOD_PraId" & vbTab & ",DOD_Nazwa" & vbTab & ",DOD_RdzId" & vbTab & ",DOD_Rodzaj" & vbTab
                    Dim _premie_historia_kolumny As String = "DOH_DodId, DOH_TwpId, DOH_ListaPlacSymbol, DOH_Nazwa, DOH_OkresOd, DOH_OkresDo, DOH_WaznyOd, DOH_WaznyDo, DOH_Wartosc1, DOH_Wartosc2, DOH_PozyczkaNr, DOH_Opis, DOH_OpeZalId, DOH_StaZalId, DOH_TS_Zal, DOH_OpeModId, DOH_StaModId, DOH_TS_Mod, DOH_OpeModKod, DOH_OpeModNazwisko, DOH_OpeZalKod, DOH_OpeZalNazwisko"
                    Dim _premie_dane As String = ""
                    Dim _premie_historia_dane As String = ""
                    ' When this setting is TAK, each row's lista cell is resolved to a payroll
                    ' definition id. Otherwise NULL is written.
                    Dim _Czy_jest_Lista_Plac_w_Imporcie As Boolean = (JK_Rejestry.Rejestr_Odczytaj("Czy plik premii zawiera symbol listy płac <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK")
                    Dim _Atrybut_wiazacy As String = JK_Rejestry.Rejestr_Odczytaj("Atrybut wiążący pracownika z plikiem", False).ToString.Trim

                    For Each _pracownik_z_pliku As DataRow In dt.Rows

                        ' Collects per-row messages across all the bonus columns. Successes write
                        ' it back unchanged, so earlier notes stay in the final status.
                        Dim _Ostatni_Status As String = "zaimportowano"

                        Dim _dt_pracownikow_Pre As DataTable
                        ' Same attribute matching as the allowance mode, using the first day of
                        ' the okres month.
                        If RB_Atrybut.Checked = True Then
                            _dt_pracownikow_Pre = Tabela_Select(" top(1) PRE_PraId as PRE_PraId, RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1) AS pre_Nazwisko_imie", _
                                                                "CDN.OAtrybuty INNER JOIN CDN.OAtrybutyKlasy ON CDN.OAtrybuty.OAT_AtkId = CDN.OAtrybutyKlasy.ATK_AtkId INNER JOIN CDN.PracEtaty ON CDN.OAtrybuty.OAT_PrcId = CDN.PracEtaty.PRE_PraId INNER JOIN CDN.OAtrybutyHist ON CDN.OAtrybuty.OAT_OatId = CDN.OAtrybutyHist.ATH_OatId ", _
                                                                "(ATH_Wartosc = N'" & _pracownik_z_pliku("pracownik").ToString.Replace("'", "''") & "') and (ATK_Nazwa = N'" & _Atrybut_wiazacy & "') and convert(date,'" & Format(JK_Data_Parse(_pracownik_z_pliku("okres"), ""), "yyyy-MM-01") & "',120) between PRE_DataOd and PRE_DataDo ", _
                                                                "PRE_PreId desc, RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", False, 0)
                        Else
                            _dt_pracownikow_Pre = Tabela_Select("PRE_PraId as PRE_PraId, " & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & " AS pre_Nazwisko_imie", "CDN.PracEtaty", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "='" & _pracownik_z_pliku("pracownik").ToString.Replace("'", "''") & "'", "" & IIf(RB_Imie.Checked, "RTRIM(PRE_Imie1) + ' ' + RTRIM(PRE_Nazwisko)", IIf(RB_Nazwisko.Checked, "RTRIM(PRE_Nazwisko) + ' ' + RTRIM(PRE_Imie1)", "RTRIM(PRE_Kod)")) & "", False, 0)
                        End If


                        If _dt_pracownikow_Pre.Rows.Count > 0 Then

                            For Each kolumna As DataColumn In dt.Columns

                                ' Columns starting with LP, Pracownik, Okres or Status, and a
                                ' column named Lista, are skipped in any letter case. Every other
                                ' column is taken as a payment type.
                                If UCase(Mid(kolumna.ColumnName, 1, 2)) <> UCase("LP") And _
                                   UCase(Mid(kolumna.ColumnName, 1, 9)) <> UCase("Pracownik") And _
                                   UCase(Mid(kolumna.ColumnName, 1, 5)) <> UCase("Okres") And _
                                   UCase(Mid(kolumna.ColumnName, 1, 6)) <> UCase("Status") And _
                                   UCase(Mid(kolumna.ColumnName, 1, 6)) <> UCase("Lista") Then


                                    ' The payment type name is the column name from its sixth
                                    ' character on, with # turned into a point. For example, a
                                    ' column named dod: Prem# looks up the type Prem.
                                    Dim _dt_Premie_z_bazy As DataTable = Tabela_Select("TWP_TwpId, TWP_Nazwa", "CDN.TypWyplata", "TWP_Nazwa='" & Mid(kolumna.ColumnName, 6).Replace("#", ".").Trim.Replace("'", "''") & "'", "", False, 0)

                                    If _dt_Premie_z_bazy.Rows.Count > 0 Then
                                        _premie_dane = _dt_pracownikow_Pre.Rows(0).Item("PRE_PraId") & ",'" & _dt_Premie_z_bazy.Rows(0).Item("TWP_Nazwa") & "',NULL,0"

                                        ' Without update mode, a bonus is valid only for the okres
                                        ' month, from its first day to its last.
                                        If Not CBool(_Importuj_Jako_Aktualizacja) Then

                                            Dim _Okres_od As String = Format(JK_Data_Parse(_pracownik_z_pliku("okres"), ""), "yyyy-MM-01")
                                            Dim _Okres_do As String = Format(CDate(_Okres_od).AddMonths(1).AddDays(-1), "yyyy-MM-dd")

                                            ' A blank cell counts as 0. Unless zero additions are
                                            ' enabled, a zero amount skips the column without
                                            ' changing the status.
                                            Dim _kwota As Double = IIf((_pracownik_z_pliku(kolumna.ColumnName) & "").ToString.Trim = "", "0", (_pracownik_z_pliku(kolumna.ColumnName) & "").ToString.Trim.Replace(".", ","))

                                            If _Czy_Importowac_Zerowe_Dodatki = True Or (_Czy_Importowac_Zerowe_Dodatki = False And _kwota <> 0) Then

                                                ' An addition with the same name and the same
                                                ' validity month blocks a second insert. The column
                                                ' then gets an exists note instead.
                                                Dim _dt_WczesniejszaPremia As DataTable = Tabela_Select("*", "CDN.Dodatki INNER JOIN CDN.DodatkiHist ON CDN.Dodatki.DOD_DodId = CDN.DodatkiHist.DOH_DodId", "(CDN.Dodatki.DOD_PraId =" & _dt_pracownikow_Pre.Rows(0).Item("PRE_PraId") & ") AND (CDN.Dodatki.DOD_Nazwa = '" & _dt_Premie_z_bazy.Rows(0).Item("TWP_Nazwa") & "') AND (CDN.DodatkiHist.DOH_WaznyOd = CONVERT(DATETIME, '" & _Okres_od & " 00:00:00', 102)) AND (CDN.DodatkiHist.DOH_WaznyDo = CONVERT(DATETIME, '" & _Okres_do & " 00:00:00', 102))", "", False, 0)

                                                If _dt_WczesniejszaPremia.Rows.Count = 0 Then

                                                    Dim _nr_premii As Integer

                                                    ' The header row is inserted first because its
                                                    ' DOD_DodId is the parent key of the history row
                                                    ' below.
                                                    _nr_premii = Tabela_Insert("CDN.Dodatki", _premie_kolumny, _premie_dane, "DOD_DodId", "DOD_DodId", False, 0)

                                                    If _nr_premii <> 0 Then
                                                        ' A comma is turned into a point here because the
                                                        ' value goes into the SQL text as a number literal;
                                                        ' for example, 150,75 is written as 150.75.
                                                        Dim _Wartosc1 As String = IIf((_pracownik_z_pliku(kolumna.ColumnName) & "").ToString.Trim = "", "0", (_pracownik_z_pliku(kolumna.ColumnName) & "").ToString.Trim.Replace(",", "."))
                                                        Dim _okres_dok_od As String = Format(JK_Data_Parse(_pracownik_z_pliku.Item("okres").ToString, ""), "yyyy-MM-01")
                                                        Dim _okres_dok_do As String = Format(CDate(_okres_dok_od).AddMonths(1).AddDays(-1), "yyyy-MM-dd")

                                                        Dim _id_listy_plac As Object = "NULL"
                                                        If _Czy_jest_Lista_Plac_w_Imporcie Then
                                                            Dim _dt_dokdefinicje As DataTable = Tabela_Select("DDf_DDfID", "CDN.DokDefinicje", "(DDf_Klasa = 600) AND (DDf_Symbol = '" & _pracownik_z_pliku.Item("lista").ToString.Replace("'", "''") & "')", "", False, 0)

                                                            If _dt_dokdefinicje.Rows.Count > 0 Then
                                                                _id_listy_plac = _dt_dokdefinicje.Rows(0).Item("DDf_DDfID")
                                                            End If
                                                        End If

                                                        ' The history row is open-ended from 1900-01-01 to
                                                        ' 2999-12-31 in its period fields. Its validity
                                                        ' covers only the okres month, and the operator
                                                        ' fields are fixed literals.
                                                        _premie_historia_dane = _nr_premii & "," & _dt_Premie_z_bazy.Rows(0).Item("TWP_TwpId") & "," & _id_listy_plac & ",'" & _dt_Premie_z_bazy.Rows(0).Item("TWP_Nazwa") & "','1900-01-01 00:00:00','2999-12-31 00:00:00','" & Format(JK_Data_Parse(_pracownik_z_pliku.Item("okres").ToString, ""), "yyyy-MM-01") & " 00:00:00','" & _okres_dok_do & " 00:00:00'," & _Wartosc1 & ",0,'','',1,1,'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',1,1,'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "','ADMIN','Administrator','ADMIN','Administrator'"

                                                        If Tabela_Insert("CDN.DodatkiHist", _premie_historia_kolumny, _premie_historia_dane, " DOH_DohId", " DOH_DohId", False, 0) <> 0 Then
                                                            _pracownik_z_pliku("status") = _Ostatni_Status
                                                        Else
                                                            _Ostatni_Status = "niepowodzenie"
                                                            _pracownik_z_pliku("status") = _Ostatni_Status
                                                        End If
                                                    Else
                                                        _Ostatni_Status = "niepowodzenie"
                                                        _pracownik_z_pliku("status") = _Ostatni_Status
                                                    End If
                                                Else
                                                    ' The word zaimportowano is removed, but the IIf
                                                    ' still sees the old, non-blank text. So when the
                                                    ' status still held only that word, the note starts
                                                    ' with a line break.
                                                    _Ostatni_Status = Replace(_Ostatni_Status, "zaimportowano", "") & IIf(_Ostatni_Status.Trim <> "", vbCrLf, "") & "isnieje premia : " & Mid(kolumna.ColumnName, 6).Replace("#", ".").Trim & vbCrLf & "w tym okresie"
                                                    _pracownik_z_pliku("status") = _Ostatni_Status
                                                End If
                                            End If
                                        Else
                                            ' Update mode takes the newest history row of the same
                                            ' employee and addition name, by highest DOH_DohId,
                                            ' whatever its period.
                                            Dim _dt_WczesniejszaPremia As DataTable = Tabela_Select(" top(1) *", "CDN.Dodatki INNER JOIN CDN.DodatkiHist ON CDN.Dodatki.DOD_DodId = CDN.DodatkiHist.DOH_DodId", "(CDN.Dodatki.DOD_PraId =" & _dt_pracownikow_Pre.Rows(0).Item("PRE_PraId") & ") AND (CDN.Dodatki.DOD_Nazwa = '" & _dt_Premie_z_bazy.Rows(0).Item("TWP_Nazwa") & "') ", "DOH_DohId DESC", False, 0)

                                            Dim _nr_premii As Integer

                                            Dim _id_listy_plac As Object = "NULL"

                                            Dim _Wartosc1 As String = IIf((_pracownik_z_pliku(kolumna.ColumnName) & "").ToString.Trim = "", "0", (_pracownik_z_pliku(kolumna.ColumnName) & "").ToString.Trim.Replace(",", "."))

                                            Dim _kwota As Double = IIf((_pracownik_z_pliku(kolumna.ColumnName) & "").ToString.Trim = "", "0", (_pracownik_z_pliku(kolumna.ColumnName) & "").ToString.Trim.Replace(".", ","))


                                            If _Czy_Importowac_Zerowe_Dodatki = True Or (_Czy_Importowac_Zerowe_Dodatki = False And _kwota <> 0) Then

                                                Dim _okres_dok_od As String = Format(JK_Data_Parse(_pracownik_z_pliku.Item("okres").ToString, ""), "yyyy-MM-01")
                                                Dim _okres_dok_do As String = Format(CDate(_okres_dok_od).AddMonths(1).AddDays(-1), "yyyy-MM-dd")

                                                Dim _Okres_od_nowego As String = "1900-01-01"
                                                ' The period end stays 2999-12-31 when
                                                ' Importuj_Bez_Daty_Konca is set. The update below
                                                ' then writes that same open end back.
                                                Dim _Okres_do_poprzedniego As Date = "2999-12-31"

                                                Dim _id_historii As Integer = -1

                                                If _Czy_jest_Lista_Plac_w_Imporcie Then
                                                    Dim _dt_dokdefinicje As DataTable = Tabela_Select("DDf_DDfID", "CDN.DokDefinicje", "(DDf_Klasa = 600) AND (DDf_Symbol = '" & _pracownik_z_pliku.Item("lista").ToString.Replace("'", "''") & "')", "", False, 0)

                                                    If _dt_dokdefinicje.Rows.Count > 0 Then
                                                        _id_listy_plac = _dt_dokdefinicje.Rows(0).Item("DDf_DDfID")
                                                    End If
                                                End If

                                                If _dt_WczesniejszaPremia.Rows.Count <> 0 Then
                                                    _nr_premii = _dt_WczesniejszaPremia.Rows(0).Item("DOD_DodID")

                                                    _id_historii = _dt_WczesniejszaPremia.Rows(0).Item("DOH_DohId")

                                                    _Okres_od_nowego = _okres_dok_od

                                                    If Importuj_Bez_Daty_Konca = True Then

                                                    Else

                                                        ' Otherwise the previous history row is closed on
                                                        ' the day before the new one starts; for a May okres
                                                        ' it ends on the last day of April.
                                                        _Okres_do_poprzedniego = CDate(_Okres_od_nowego).AddDays(-1)
                                                    End If

                                                    Tabela_WykonajPolecenie("update CDN.DodatkiHist set DOH_OkresDo = '" & Format(_Okres_do_poprzedniego, "yyyy-MM-dd") & "' where DOH_DohId = " & _id_historii, False, 0)
                                                    oo()

                                                Else
                                                    ' With no earlier addition, a new header is created
                                                    ' and the new history row keeps the 1900-01-01
                                                    ' start.
                                                    _nr_premii = Tabela_Insert("CDN.Dodatki", _premie_kolumny, _premie_dane, "DOD_DodId", "DOD_DodId", False, 0)
                                                    If _nr_premii <> 0 Then
                                                    Else
                                                        _Ostatni_Status = "niepowodzenie"
                                                        _pracownik_z_pliku("status") = _Ostatni_Status
                                                    End If
                                                End If

                                                ' The new history row starts at _Okres_od_nowego and
                                                ' runs open-ended to 2999-12-31, with validity
                                                ' limited to the okres month.
                                                _premie_historia_dane = _nr_premii & "," & _dt_Premie_z_bazy.Rows(0).Item("TWP_TwpId") & "," & _id_listy_plac & ",'" & _dt_Premie_z_bazy.Rows(0).Item("TWP_Nazwa") & "','" & _Okres_od_nowego & " 00:00:00','" & "2999-12-31 00:00:00','" & _okres_dok_od & " 00:00:00','" & _okres_dok_do & " 00:00:00'," & _Wartosc1 & ",0,'','',1,1,'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',1,1,'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "','ADMIN','Administrator','ADMIN','Administrator'"


                                                If Tabela_Insert("CDN.DodatkiHist", _premie_historia_kolumny, _premie_historia_dane, " DOH_DohId", " DOH_DohId", False, 0) <> 0 Then
                                                    _pracownik_z_pliku("status") = _Ostatni_Status
                                                Else
                                                    _Ostatni_Status = "niepowodzenie"
                                                    _pracownik_z_pliku("status") = _Ostatni_Status
                                                End If
                                            End If
                                        End If

                                    Else
                                        ' A column whose name matches no payment type adds a note
                                        ' to the status, and the loop goes on to the next column.
                                        _Ostatni_Status = Replace(_Ostatni_Status, "zaimportowano", "") & vbCrLf & "brak dodatku : " & Mid(kolumna.ColumnName, 6).Replace("#", ".").Trim
                                        _pracownik_z_pliku("status") = _Ostatni_Status
                                    End If
                                End If

                            Next
                        Else
                            _pracownik_z_pliku("status") = "pominięto!" & vbCrLf & "brak pracownika"
                        End If
                        Application.DoEvents()

                        TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.STOPY_16x16, "Importuję dane pracowników...", False, False)

                    Next

                End If

                ' Rebinding shows the statuses written into dt during the loop.
                DataGridView1.DataSource = dt
            Catch ex As Exception
                Label_Ostatnio.Text = "nie udało się zapisać danych! " & ex.Message
            End Try

            If (TypeOf (dt.Columns.Item("status")) Is DataColumn) Then
                dt.Columns.Item("status").Dispose()
                DataGridView1.DataSource = dt
            End If

            ' Statuses can span several lines through vbCrLf, so each row is resized to show all
            ' of its cells.
            For Each wiersz As DataGridViewRow In DataGridView1.Rows
                Me.DataGridView1.AutoResizeRow(wiersz.Index, DataGridViewAutoSizeRowMode.AllCells)
            Next

            TS_ProgressBar.Visible = False

        Else
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Informacja, JK_Funkcje_Graficzne._Ikona.Informacja, "", "||Wersja DEMO nie zapisuje danych do Optimy!", "", JK_Funkcje_Graficzne._Button_Ikona.OK, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, True, -1, DialogResult.OK, -1, "", JK_Funkcje_Graficzne._Button_Ikona.Brak, Nothing)
        End If

        ' Resets the status strip on both the demo and the import path.
        TSL_Status_Ustaw_IkoneTekst(Me, My.Resources.Puste_16x16, "Koniec importu.", False, False)

        JK_Powiedz(False)


    End Sub


#End Region


End Class
