Imports JK_Bibliotekax_4

Public Class ExcelTests
    Inherits Test_Okna

    <Fact>
    Public Sub Allowances_xls_read_the_configured_columns_and_both_period_forms()
        JK_Rejestry.Rejestr_Zapisz("Nazwa kolumny (XLS) zawierająca informacje o pracowniku", "Nr.ewid")
        JK_Rejestry.Rejestr_Zapisz("Czy plik premii zawiera symbol listy płac <Tak/Nie>", "Tak")
        Otworz()
        Dim plik = Nowy_Skoroszyt(Arkusz("premie", W("Nr.ewid", "Okres", "Premia", "Delegacja", "PZU", "Lista"),
                                                   W("KOW", "03-2026", 100, 50, 0, "LP/1"),
                                                   W("NOW", New Date(2026, 3, 15), 250.5, Nothing, 10, "LP/2")))
        Dim dt = Wczytaj(Okno.RadioButton_Dodatki, plik)
        Assert.Equal({"Lp", "pracownik", "dod0 Premia", "dod1 Delegacja", "dod2 PZU", "okres", "lista"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray)
        Assert.Equal({"KOW", "NOW"}, Kolumna(dt, "pracownik"))
        ' Decimals keep a comma, and an empty Delegacja cell stays empty rather than becoming 0.
        Assert.Equal({"100", "250,5"}, Kolumna(dt, "dod0 Premia"))
        Assert.Equal({"50", ""}, Kolumna(dt, "dod1 Delegacja"))
        ' The period accepts text in MM-yyyy form, which gives the first of the month, or a real
        ' date, which is kept as is: 2026-03-15 stays 2026-03-15.
        Assert.Equal({"2026-03-01", "2026-03-15"}, Kolumna(dt, "okres"))
        Assert.Equal({"LP/1", "LP/2"}, Kolumna(dt, "lista"))
        Assert.True(Okno.Button_Zapisz.Enabled)
    End Sub

    <Fact>
    Public Sub Drivers_per_diems_read_akronim_amount_country_and_period()
        Otworz()
        Dim plik = Nowy_Skoroszyt(Arkusz("Diety_kierowców", W("Akronim", "Diety", "Kraj", "Okres"),
                                                            W("KOW", 25.5, "Niemcy", New Date(2026, 3, 1)),
                                                            W("NOW", 40, "Francja", "2026-03-01")))
        Dim dt = Wczytaj(Okno.RadioButton_Diety, plik)
        Assert.Equal({"KOW", "NOW"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"25,5", "40"}, Kolumna(dt, "dod Diety"))
        Assert.Equal({"Niemcy", "Francja"}, Kolumna(dt, "Kraj"))
        Assert.Equal({"2026-03-01", "2026-03-01"}, Kolumna(dt, "okres"))
        Assert.Equal("Wczytano pracowników:2", Module_Komunikat._Bledy_Ostatni_Komunikat)
    End Sub

    <Fact>
    Public Sub Monday_takes_the_employee_from_the_grafik_sheet_and_the_times_from_the_monitoring_sheet()
        Otworz()
        ' Times are dates on 1899-12-30, the zero day of Excel serial dates, so only the time of
        ' day counts. Text such as "17.03.2026" and "08:00" gives the same output form.
        Dim plik = Nowy_Skoroszyt(Arkusz("grafik Jan Kowalski", W("Grafik Jan Kowalski")),
                                  Arkusz("monitorowanie-czasu", W("1", "Praca", New Date(2026, 3, 15), "x", New Date(1899, 12, 30, 7, 0, 0), New Date(1899, 12, 30, 15, 30, 0)),
                                                                W("2", "ENDED BY", New Date(2026, 3, 15), "x", New Date(1899, 12, 30, 7, 0, 0), New Date(1899, 12, 30, 8, 0, 0)),
                                                                W("3", Nothing, New Date(2026, 3, 16), "x", New Date(1899, 12, 30, 7, 0, 0), New Date(1899, 12, 30, 8, 0, 0)),
                                                                W("4", "Praca", "17.03.2026", "x", "08:00", "16:00")))
        Dim dt = Wczytaj(Okno.RadioButton_CzasPracy_Monday, plik)
        Assert.Equal({"Jan Kowalski", "Jan Kowalski"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"2026-03-15", "2026-03-17"}, Kolumna(dt, "data"))
        Assert.Equal({"07:00:00", "08:00:00"}, Kolumna(dt, "od"))
        Assert.Equal({"15:30:00", "16:00:00"}, Kolumna(dt, "do"))
    End Sub

    <Fact>
    Public Sub Time_xls_makes_a_row_per_day_with_hours_with_and_without_department_and_project()
        Otworz()
        Dim plik = Nowy_Skoroszyt(Arkusz("Czas pracy", W("Pracownik", "Wydział", "Projekt", New Date(2026, 3, 1), New Date(2026, 3, 2)),
                                                       W("Kowalski Jan", "PROD", "P.1", 8, 6.25),
                                                       W("Nowak Anna", "BIURO", "P.2", Nothing, 7),
                                                       W(Nothing, "BIURO", "P.3", 8, 8)))
        Dim dt = Wczytaj(Okno.RadioButton_CzasPracy_XLS, plik)
        Assert.Equal({"Kowalski Jan", "Kowalski Jan", "Nowak Anna"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"2026-03-01", "2026-03-02", "2026-03-02"}, Kolumna(dt, "data"))
        Assert.Equal({"07:00:00", "07:00:00", "07:00:00"}, Kolumna(dt, "od"))
        Assert.Equal({"15:00:00", "13:15:00", "14:00:00"}, Kolumna(dt, "do"))
        Assert.False(dt.Columns.Contains("Projekt"))

        ' Department and project columns appear only once these settings are "Tak". Dots in
        ' project names become underscores, so P.1 becomes P_1.
        JK_Rejestry.Rejestr_Zapisz("Czy arkusz zawiera dla Czas pracy kolumne wydział", "Tak")
        JK_Rejestry.Rejestr_Zapisz("Czy arkusz zawiera dla Czas pracy kolumne projekt", "Tak")
        dt = Wczytaj(Okno.RadioButton_CzasPracy_XLS, plik)
        Assert.Equal({"PROD", "PROD", "BIURO"}, Kolumna(dt, "Wydział"))
        Assert.Equal({"P_1", "P_1", "P_2"}, Kolumna(dt, "Projekt"))
    End Sub

    <Fact>
    Public Sub Kadromierz_builds_the_employee_by_each_identification_and_skips_empty_shifts()
        Otworz()
        Dim plik = Nowy_Skoroszyt(Arkusz("Czas_przepracowany", W("Nazwisko", "Imie", "Kod", "data", "W1_GodzOd", "W1_GodzDo", "W2_GodzOd", "W2_GodzDo"),
                                                               W("Kowalski", "Jan", "KOW", New Date(2026, 3, 2), "07:00", "15:00", "16:00", "18:00"),
                                                               W("Nowak", "Anna", "NOW", New Date(2026, 3, 3), "08:00", "08:00", "09:00", "17:00"),
                                                               W("Zając", "Ewa", "ZAJ", New Date(2026, 3, 4), "06:00", "14:00", Nothing, Nothing)))
        Dim dt = Wczytaj(Okno.RadioButton_Kadromierz, plik)
        Assert.Equal({"Kowalski Jan", "Kowalski Jan", "Nowak Anna", "Zając Ewa"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"1", "1", "2", "3"}, Kolumna(dt, "Lp"))
        Assert.Equal({"2026-03-02", "2026-03-02", "2026-03-03", "2026-03-04"}, Kolumna(dt, "data"))
        Assert.Equal({"07:00:00", "16:00:00", "09:00:00", "06:00:00"}, Kolumna(dt, "od"))
        Assert.Equal({"15:00:00", "18:00:00", "17:00:00", "14:00:00"}, Kolumna(dt, "do"))
        Assert.Equal("Pominieto pozycje gdzie godzina OD = DO", Module_Komunikat._Bledy_Ostatni_Komunikat)

        ' RB_Imie puts the name first and RB_Akronim uses the Kod column instead of surname plus
        ' name.
        Okno.RB_Imie.Checked = True
        Assert.Equal({"Jan Kowalski", "Jan Kowalski", "Anna Nowak", "Ewa Zając"}, Kolumna(Wczytaj(Okno.RadioButton_Kadromierz, plik), "pracownik"))
        Okno.RB_Akronim.Checked = True
        Assert.Equal({"KOW", "KOW", "NOW", "ZAJ"}, Kolumna(Wczytaj(Okno.RadioButton_Kadromierz, plik), "pracownik"))
    End Sub

    <Fact>
    Public Sub Zone_change_reads_day_lists_below_B4_into_dates_of_the_chosen_month()
        JK_Rejestry.Rejestr_Zapisz("Lista kolumn zmieniająca strefę pracy na STREFA 2", "Termin delegacji")
        JK_Rejestry.Rejestr_Zapisz("Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", "Nazwisko + Imie + Urodzony")
        Otworz()
        Dim plik = Nowy_Skoroszyt(Arkusz("ODDELEGOWANIE", W("Zestawienie"), W(), W(),
                                         W("x", "Nazwisko", "Imie", "Kod", "Urodzony", "TERMIN URLOPU WYPOCZYNKOWEGO", "TERMIN URLOPU BEZPŁATNEGO", "TERMIN INNYCH NIEOBECNOŚCI", "Termin delegacji"),
                                         W("x", "Kowalski", "Jan", "KOW", "1980-05-17", "3,17", Nothing, Nothing, Nothing),
                                         W("x", "Nowak", "Anna", "NOW", "1990-01-02", Nothing, 5, Nothing, "20")))
        ' Choosing this import shows the year and month pickers, hides the zone picker, and allows
        ' composite identification but not attribute identification.
        Okno.RadioButton_ZmianaStrefyPracy.Checked = True
        Assert.True(Okno.NumericUpDown_Rok.Visible And Okno.ComboBox_Miesiac.Visible And Okno.Label_Rok_Miesiac.Visible)
        Assert.False(Okno.ComboBox_Strefa.Visible)
        Assert.True(Okno.RB_Laczona.Enabled)
        Assert.False(Okno.RB_Atrybut.Enabled)
        Okno.NumericUpDown_Rok.Value = 2026
        Okno.ComboBox_Miesiac.SelectedIndex = 2
        Dim dt = Wczytaj(Okno.RadioButton_ZmianaStrefyPracy, plik)
        Assert.Equal({"Kowalski Jan", "Kowalski Jan", "Nowak Anna", "Nowak Anna"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"2026-03-03", "2026-03-17", "2026-03-05", "2026-03-20"}, Kolumna(dt, "data"))
        Assert.Equal({"Polska", "Polska", "Polska", "Niemcy"}, Kolumna(dt, "nowa strefa"))

        ' The composite key appends the birth date to surname and name.
        Okno.RB_Laczona.Checked = True
        Assert.Equal({"Kowalski Jan 1980-05-17", "Kowalski Jan 1980-05-17", "Nowak Anna 1990-01-02", "Nowak Anna 1990-01-02"}, Kolumna(Wczytaj(Okno.RadioButton_ZmianaStrefyPracy, plik), "pracownik"))
    End Sub

    <Fact>
    Public Sub A_workbook_without_the_expected_sheet_gives_the_error_and_disables_saving()
        Otworz()
        Dim plik = Nowy_Skoroszyt(Arkusz("inny", W("a", "b", "c"), W(1, 2, 3)))
        For Each rodzaj In {Okno.RadioButton_Dodatki, Okno.RadioButton_Diety, Okno.RadioButton_CzasPracy_Monday, Okno.RadioButton_Kadromierz, Okno.RadioButton_ZmianaStrefyPracy}
            ' The message is cleared before every kind, so each check sees only the message of
            ' that import.
            Module_Komunikat._Bledy_Ostatni_Komunikat = ""
            Wczytaj(rodzaj, plik)
            Assert.Contains("could not find the object", Module_Komunikat._Bledy_Ostatni_Komunikat)
            Assert.False(Okno.Button_Zapisz.Enabled)
        Next
    End Sub
End Class
