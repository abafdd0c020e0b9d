Imports JK_Bibliotekax_4
Imports Npgsql

Public Class ComZapisTests
    Inherits Test_Okna

    <Fact>
    Public Sub Summaries_are_saved_through_the_session_and_an_unknown_employee_is_skipped()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan")
        Otworz()
        Okno.RB_Akronim.Checked = True
        ' The hour columns hold decimals, and the SQL check expects 7.5 as 07:30 and 2.25 as
        ' 02:15, so quarter and half hours must survive the conversion to time.
        Wczytaj(Okno.RadioButton_Zestawienia, Nowy_Skoroszyt(Arkusz("Z", W("pracownik", "data od", "data do", "praca dni", "praca godziny", "godziny nocne", "praca w swieta", "praca w dni wolne", "nadgodziny 50", "nadgodziny 100"),
                                                                    W("KOW", New Date(2026, 3, 1), New Date(2026, 3, 31), 21, 168, 7.5, 0, 8, 2.25, 0),
                                                                    W("NIKT", New Date(2026, 3, 1), New Date(2026, 3, 31), 20, 160, 0, 0, 0, 0, 4))))
        Zapisz()
        ' Statuses follow sheet row order, so the first belongs to KOW and the second to the
        ' unknown NIKT.
        Assert.Equal({"zaimportowano", "brak pracownika NIKT - pominięto!"}, Kolumna(Okno.dt, "status"))
        ' string_agg over the whole table gives a '|'-free line only when exactly one row was
        ' written, so this also proves the skipped row left nothing behind.
        Assert.Equal(kow & " 2026-03-01 2026-03-31 21 168:00 07:30 00:00 08:00 02:15 00:00", Sql("cdn_test1", "SELECT string_agg(concat_ws(' ', ZES_PraId, to_char(ZES_OkresOd, 'YYYY-MM-DD'), to_char(ZES_OkresDo, 'YYYY-MM-DD'), ZES_Ilosc, ZES_Czas, ZES_CzasNoc, ZES_CzasSW, ZES_CzasWolne, ZES_Nadgodziny50, ZES_Nadgodziny100), '|') FROM cdn.Stub_Zestawienia"))
        ' Every entry in the status list ends with vbLf, the last one included, and repeats the
        ' row's date range.
        Assert.Equal("KOW data od: 2026-03-01 data do: 2026-03-31 - zaimportowano." & vbLf & "brak pracownika NIKT data od: 2026-03-01 data do: 2026-03-31 - pominięto!" & vbLf, Module_Form_Status.Lista_Statusu.Text)
    End Sub

    ''' <summary>
    ''' Rows are ordered by PDI_PdiId so the expected text follows insert order. Prefixing "" makes
    ''' the result a String even when the aggregate over an empty table yields no value.
    ''' </summary>
    Private Function Diety() As String
        Return "" & Sql("cdn_test1", "SELECT string_agg(concat_ws(' ', PDI_PraId, PDI_Kraj, to_char(PDI_OkresOd, 'YYYY-MM-DD'), to_char(PDI_OkresDo, 'YYYY-MM-DD'), PDI_KwotaDiety), '|' ORDER BY PDI_PdiId) FROM cdn.PracDiety")
    End Function

    <Fact>
    Public Sub Per_diems_are_summed_into_one_item_by_country_or_not_at_all_as_set()
        Dim kow = Pracownik("Kowalski Jan", "Kowalski", "Jan")
        ' K-01 exists only as the value of the Nazwisko_Imie attribute on this employee, so the
        ' sheet's K-01 rows can only reach the employee through that attribute.
        Sql("cdn_test1", "INSERT INTO cdn.OAtrybutyKlasy (ATK_Nazwa) VALUES ('Nazwisko_Imie'); INSERT INTO cdn.OAtrybuty (OAT_AtkId, OAT_PrcId) VALUES (1, @p0); INSERT INTO cdn.OAtrybutyHist (ATH_OatId, ATH_Wartosc) VALUES (1, 'K-01')", kow)
        Dim plik = Nowy_Skoroszyt(Arkusz("Diety_kierowców", W("Akronim", "Diety", "Kraj", "Okres"), W("K-01", 25.5, "Niemcy", New Date(2026, 3, 1)), W("K-01", 40, "Niemcy", New Date(2026, 3, 1)), W("K-01", 10, "Francja", New Date(2026, 3, 1)), W("NIKT", 1, "Polska", New Date(2026, 3, 1))))
        Otworz()
        Wczytaj(Okno.RadioButton_Diety, plik)
        Zapisz()
        ' With default settings, all three K-01 amounts, 25.5 + 40 + 10 = 75.5, become one item
        ' spanning the whole month. The country is empty, hence the two spaces after the id. The
        ' NIKT row adds nothing.
        Assert.Equal(kow & "  2026-03-01 2026-03-31 75.5", Diety)
        Assert.Contains("brak pracownika NIKT - pominięto!", Module_Form_Status.Lista_Statusu.Text)

        ' The table is cleared between phases so each Diety result shows only the latest save.
        Sql("cdn_test1", "DELETE FROM cdn.PracDiety")
        JK_Rejestry.Rejestr_Zapisz("Czy sumować diety do jednej pozycji dla pracownika <Tak/Nie>", "Nie")
        JK_Rejestry.Rejestr_Zapisz("Czy import diet zapisywać jako cały miesiąc czy jako osobne zapisy", "jako osobne zapisy")
        Otworz()
        Wczytaj(Okno.RadioButton_Diety, plik)
        Zapisz()
        ' With summing off but per-country grouping on, Germany gives 25.5 + 40 = 65.5 and France
        ' gives 10. These are stored under the codes DE and FR as single-day items on 2026-03-02
        ' and 2026-03-03.
        Assert.Equal(kow & " DE 2026-03-02 2026-03-02 65.5|" & kow & " FR 2026-03-03 2026-03-03 10", Diety)

        Sql("cdn_test1", "DELETE FROM cdn.PracDiety")
        JK_Rejestry.Rejestr_Zapisz("Czy sumować diety wg kraju dla pracownika <Tak/Nie>", "Nie")
        Otworz()
        ' The import kind and RB_Nazwisko are set after Otworz, so the sheet's Akronim column is
        ' compared with surname plus name instead of going through the attribute.
        Okno.RadioButton_Diety.Checked = True
        Okno.RB_Nazwisko.Checked = True
        Wczytaj(Okno.RadioButton_Diety, Nowy_Skoroszyt(Arkusz("Diety_kierowców", W("Akronim", "Diety", "Kraj", "Okres"), W("Kowalski Jan", 25.5, "Niemcy", New Date(2026, 3, 10)), W("Kowalski Jan", 40, "Niemcy", New Date(2026, 3, 12)))))
        Zapisz()
        ' With per-country summing also off, the two German rows stay separate and keep their own
        ' dates.
        Assert.Equal(kow & " DE 2026-03-10 2026-03-10 25.5|" & kow & " DE 2026-03-12 2026-03-12 40", Diety)
    End Sub

    <Fact>
    Public Sub A_failed_login_puts_its_message_under_the_grid()
        Otworz()
        Wczytaj(Okno.RadioButton_Diety, Nowy_Skoroszyt(Arkusz("Diety_kierowców", W("Akronim", "Diety", "Kraj", "Okres"), W("KOW", 25.5, "Niemcy", New Date(2026, 3, 1)))))
        Okno.TSCB_Wielofirmowosc.SelectedIndex = 1
        ' PostgreSQL keeps already open sessions when ALLOW_CONNECTIONS is switched off. Pools are
        ' cleared first so the save has to open a fresh connection and is refused.
        NpgsqlConnection.ClearAllPools()
        Sql("cdn_test1", "ALTER DATABASE cdn_test2 ALLOW_CONNECTIONS false")
        ' Finally restores logins even when Zapisz throws. The count query below and later tests
        ' both need cdn_test2 reachable again.
        Try
            Zapisz()
        Finally
            Sql("cdn_test1", "ALTER DATABASE cdn_test2 ALLOW_CONNECTIONS true")
        End Try
        Assert.StartsWith("Nie udało się zalogować do firmy Test2", Okno.Label_Ostatnio.Text)
        Assert.Equal(0L, Sql("cdn_test2", "SELECT count(*) FROM cdn.PracDiety"))
    End Sub

    <Fact>
    Public Sub Zone_change_sets_the_zone_of_the_planned_day_by_each_identification()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan"), now = Pracownik("NOW", "Nowak", "Anna")
        ' A Pracidx entry with code BEZ. The sheet row for BEZ is expected to be skipped.
        Sql("cdn_test1", "INSERT INTO cdn.Pracidx VALUES (99, 'BEZ', 'Bez', 'Konta')")
        For Each p In {kow, now}
            ' Each employee gets one planned day on 2026-03-03. The CTE returns its id, and UNION
            ' ALL inserts two hour ranges for it, both in zone 1.
            Sql("cdn_test1", "WITH d AS (INSERT INTO cdn.PracPlanDni (PPL_PraId, PPL_Data) VALUES (@p0, '2026-03-03') RETURNING PPL_PplId) INSERT INTO cdn.PracPlanDniGodz (PGL_PplId, PGL_Strefa) SELECT PPL_PplId, 1 FROM d UNION ALL SELECT PPL_PplId, 1 FROM d", p)
        Next
        ' Only the Termin delegacji column switches to STREFA 2, and that zone's acronym is set to
        ' Nieznana. The import then reports Nieznana as a missing zone for the day 4 taken from
        ' that column.
        JK_Rejestry.Rejestr_Zapisz("Lista kolumn zmieniająca strefę pracy na STREFA 2", "Termin delegacji")
        JK_Rejestry.Rejestr_Zapisz("STREFA 2 - Akronim strefy", "Nieznana")
        JK_Rejestry.Rejestr_Zapisz("Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", "Nazwisko + Imie + Urodzony")
        ' Day lists hold day numbers of the chosen month: with March 2026 picked, "3,17" means
        ' 2026-03-03 and 2026-03-17, and "4" means 2026-03-04.
        Dim plik = Nowy_Skoroszyt(Arkusz("ODDELEGOWANIE", W(), W(), W(), W("x", "Nazwisko", "Imie", "Kod", "Urodzony", "TERMIN URLOPU WYPOCZYNKOWEGO", "TERMIN URLOPU BEZPŁATNEGO", "TERMIN INNYCH NIEOBECNOŚCI", "Termin delegacji"),
                                         W("x", "Bez", "Konta", "BEZ", "1970-01-01", "3", Nothing, Nothing, Nothing),
                                         W("x", "Kowalski", "Jan", "KOW", "1980-05-17", "3,17", Nothing, Nothing, "4")))
        ' Lists employee:zone per hour range in insert order, so each planned day appears twice.
        Dim strefy = Function() "" & Sql("cdn_test1", "SELECT string_agg(PPL_PraId || ':' || PGL_Strefa, ' ' ORDER BY PGL_PglId) FROM cdn.PracPlanDniGodz JOIN cdn.PracPlanDni ON PGL_PplId = PPL_PplId")
        Otworz()
        Okno.RadioButton_ZmianaStrefyPracy.Checked = True
        Okno.NumericUpDown_Rok.Value = 2026
        ' Index 2 is March, the month of the planned days.
        Okno.ComboBox_Miesiac.SelectedIndex = 2
        Okno.RB_Akronim.Checked = True
        Wczytaj(Okno.RadioButton_ZmianaStrefyPracy, plik)
        Zapisz()
        Assert.StartsWith("pominięto!" & vbCrLf, Kolumna(Okno.dt, "status")(0))
        ' After the BEZ row, KOW's day 3 imports, day 17 has no planned day, and delegation day 4
        ' is skipped for the unknown zone.
        Assert.Equal({"zaimportowano", "brak zaplanowanego dnia pracy 2026-03-17 - pominięto!", "brak strefy Nieznana - pominięto!"}, Kolumna(Okno.dt, "status").Skip(1).ToArray)
        ' KOW's planned day now has zone 3 in both ranges. NOW has no sheet row and keeps zone 1.
        Assert.Equal(kow & ":3 " & kow & ":3 " & now & ":1 " & now & ":1", strefy())

        ' Resetting zones to 1 makes the final assertion prove that the loop's imports wrote zone
        ' 3 again.
        Sql("cdn_test1", "UPDATE cdn.PracPlanDniGodz SET PGL_Strefa = 1")
        Okno.RB_Laczona.Checked = True
        ' A single column is read from Kod; every other kind reads surname, name and birth date.
        For Each rodzaj In {"pojedyncza kolumna", "Imię + Nazwisko", "Nazwisko + Imię", "Nazwisko + Imię + DataUrodzenia"}
            JK_Rejestry.Rejestr_Zapisz("Rodzaj kolumny łączonej (Akronim/Kod pracownika)", rodzaj)
            JK_Rejestry.Rejestr_Zapisz("Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", If(rodzaj = "pojedyncza kolumna", "Kod", "Nazwisko + Imie + Urodzony"))
            Wczytaj(Okno.RadioButton_ZmianaStrefyPracy, plik)
            Zapisz()
            ' Index 1 is KOW's first day. For the kinds without a birth date, the looked-up key
            ' still carries 1980-05-17, so no employee is found.
            Assert.Equal(If(rodzaj.EndsWith("DataUrodzenia") Or rodzaj = "pojedyncza kolumna", "zaimportowano", "brak pracownika Kowalski Jan 1980-05-17 - pominięto!"), Kolumna(Okno.dt, "status")(1))
        Next
        Assert.Equal(kow & ":3 " & kow & ":3 " & now & ":1 " & now & ":1", strefy())
    End Sub
End Class
