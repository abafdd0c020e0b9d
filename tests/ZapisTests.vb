Imports JK_Bibliotekax_4

Public Class ZapisTests
    Inherits Test_Okna

    ''' <summary>
    ''' Lists one line for each saved hour row: employee id, day, Lp, from-to, zone, department and
    ''' project, in PGR_PgrId order. The condition is pasted in as raw SQL. With no rows string_agg
    ''' gives NULL, which comes out as "".
    ''' </summary>
    Private Shared Function Godziny(Optional warunek As String = "true") As String
        Return String.Join("|", Sql("cdn_test1", "SELECT string_agg(PPR_PraId || ' ' || to_char(PPR_Data, 'YYYY-MM-DD') || ' ' || PGR_Lp || ' ' || to_char(PGR_OdGodziny, 'HH24:MI') || '-' || to_char(PGR_DoGodziny, 'HH24:MI') || ' ' || PGR_Strefa || ' ' || PGR_DzlId || ' ' || PGR_PrjId, '|' ORDER BY PGR_PgrId) FROM cdn.PracPracaDniGodz JOIN cdn.PracPracaDni ON PGR_PprId = PPR_PprId WHERE " & warunek))
    End Function

    <Fact>
    Public Sub Working_time_csv_is_saved_per_day_by_each_identification()
        ' The CSV has two Kowalski periods on one day, one Nowak line, an exact repeat of the
        ' first Kowalski line and an unknown person.
        Dim kow = Pracownik("KOW", "Kowalski", "Jan"), now = Pracownik("NOW", "Nowak", "Anna")
        Otworz()
        Wczytaj(Okno.RadioButton_Czas, Nowy_Plik(".csv", "Kowalski Jan;15.03.2026;07:00;15:00", "Kowalski Jan;15.03.2026;16:00;18:00", "Nowak Anna;15.03.2026;08:00;16:00", "Kowalski Jan;15.03.2026;07:00;15:00", "Brak Ktoś;15.03.2026;08:00;16:00"))
        Zapisz()
        ' The repeat is refused as an overlap with an earlier row of the same file, and the
        ' unknown name as a missing employee. The other rows are saved.
        Assert.Equal({"zaimportowano", "zaimportowano", "zaimportowano", "pominięto!" & vbCrLf & "pokrywa się z inną obecnością", "pominięto!" & vbCrLf & "brak pracownika"}, Kolumna(Okno.dt, "status"))
        ' Lp numbers the periods within one employee's day (1 and 2 for Kowalski). The zone is the
        ' default 1, and department and project are 1.
        Assert.Equal(kow & " 2026-03-15 1 07:00-15:00 1 1 1|" & kow & " 2026-03-15 2 16:00-18:00 1 1 1|" & now & " 2026-03-15 1 08:00-16:00 1 1 1", Godziny)
        ' Two day rows: one for Kowalski's day with both periods and one for Nowak.
        Assert.Equal(2L, Sql("cdn_test1", "SELECT count(*) FROM cdn.PracPracaDni"))

        Okno.RB_Imie.Checked = True
        ' Zone 2 stays selected for both later saves, because reading a file does not reset it.
        Okno.ComboBox_Strefa.SelectedValue = 2
        Wczytaj(Okno.RadioButton_Czas, Nowy_Plik(".csv", "Jan Kowalski;16.03.2026;07:00;15:00"))
        Zapisz()
        Okno.RB_Akronim.Checked = True
        Wczytaj(Okno.RadioButton_Czas, Nowy_Plik(".csv", "NOW;17.03.2026;07:00;15:00"))
        Zapisz()
        ' The filter keeps only the two days saved after the first batch.
        Assert.Equal(kow & " 2026-03-16 1 07:00-15:00 2 1 1|" & now & " 2026-03-17 1 07:00-15:00 2 1 1", Godziny("PPR_Data > '2026-03-15'"))
    End Sub

    <Fact>
    Public Sub Working_time_xls_saves_department_and_project_and_needs_a_zone()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan")
        ' The returned ids are put into the expected text below.
        Dim dzial = Sql("cdn_test1", "INSERT INTO cdn.Dzialy (DZL_Kod) VALUES ('PROD') RETURNING DZL_DzlId")
        Dim projekt = Sql("cdn_test1", "INSERT INTO cdn.DefProjekty (PRJ_Kod) VALUES ('P_1') RETURNING PRJ_PrjId")
        ' Both settings make the read expect department and project columns in the sheet.
        JK_Rejestry.Rejestr_Zapisz("Czy arkusz zawiera dla Czas pracy kolumne wydział", "Tak")
        JK_Rejestry.Rejestr_Zapisz("Czy arkusz zawiera dla Czas pracy kolumne projekt", "Tak")
        Otworz()
        ' The date is a column header, and a cell holds hours for that day. The second row has
        ' unknown codes and an empty cell, so it saves nothing. "P.1" in the file is expected to
        ' find the project coded "P_1".
        Dim plik = Nowy_Skoroszyt(Arkusz("Czas pracy", W("Pracownik", "Wydział", "Projekt", New Date(2026, 3, 2)), W("Kowalski Jan", "PROD", "P.1", 8), W("Kowalski Jan", "BRAK", "P.9", Nothing)))
        Wczytaj(Okno.RadioButton_CzasPracy_XLS, plik)
        Zapisz()
        ' Eight hours are saved as 07:00-15:00, together with the matched department and project
        ' ids.
        Assert.Equal(kow & " 2026-03-02 1 07:00-15:00 1 " & dzial & " " & projekt, Godziny)

        ' With no zone selected the save is refused and only the label says why.
        Okno.ComboBox_Strefa.SelectedIndex = -1
        Wczytaj(Okno.RadioButton_CzasPracy_XLS, plik)
        Zapisz()
        Assert.Equal("nie wybrano strefy!", Okno.Label_Ostatnio.Text)
    End Sub

    <Fact>
    Public Sub Kadromierz_saves_midnight_as_0000()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan")
        Otworz()
        Okno.RB_Akronim.Checked = True
        ' The second period is 06:00-06:00, of zero length, and does not appear among the saved
        ' hours. Nowak has no employee row.
        Wczytaj(Okno.RadioButton_Kadromierz, Nowy_Skoroszyt(Arkusz("Czas_przepracowany", W("Nazwisko", "Imie", "Kod", "data", "W1_GodzOd", "W1_GodzDo", "W2_GodzOd", "W2_GodzDo"),
                                                                  W("Kowalski", "Jan", "KOW", New Date(2026, 3, 2), "16:00", "24:00", "06:00", "06:00"),
                                                                  W("Nowak", "Anna", "NOW", New Date(2026, 3, 2), "08:00", "16:00", "06:00", "06:00"))))
        Zapisz()
        Assert.Equal({"zaimportowano", "pominięto!" & vbCrLf & "brak pracownika"}, Kolumna(Okno.dt, "status"))
        ' The 24:00 end of the first period is stored as 00:00.
        Assert.Equal(kow & " 2026-03-02 1 16:00-00:00 1 1 1", Godziny)
    End Sub

    <Fact>
    Public Sub Roger_time_maps_the_zone_and_does_not_save_a_repeat()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan")
        ' Pairs a Roger zone name with an Optima zone name, with pairs separated by "#" and the
        ' two names by ";".
        JK_Rejestry.Rejestr_Zapisz("ROGER - Mapowanie stref pracy (<1 strefa Roger>;<strefa Optima>#<2 strefa Roger>;<strefa Optima>#...", "Praca;Polska#Przerwa;przerwa#")
        Otworz()
        Dim plik = Nowy_Skoroszyt(Arkusz("Eksport", W("Nazwisko", "Imie", "Kod", "Data", "Od", "Do", "Strefa"),
                                         W("Kowalski", "Jan", "KOW", New Date(2026, 3, 2), New Date(1899, 12, 30, 7, 0, 0), New Date(1899, 12, 30, 15, 0, 0), "PRACA"),
                                         W("Kowalski", "Jan", "KOW", New Date(2026, 3, 2), New Date(1899, 12, 30, 15, 0, 0), New Date(1899, 12, 30, 15, 30, 0), "Przerwa"),
                                         W("Kowalski", "Jan", "KOW", New Date(2026, 3, 3), New Date(1899, 12, 30, 7, 0, 0), New Date(1899, 12, 30, 15, 0, 0), "Nieznana")))
        Wczytaj(Okno.RadioButton_CzasPracy_ROGER, plik)
        Zapisz()
        Assert.Equal({"zaimportowano", "zaimportowano", "zaimportowano"}, Kolumna(Okno.dt, "status"))
        ' The expected zones are 3 for "PRACA", 2 for "Przerwa" and 2 for the unlisted "Nieznana".
        Assert.Equal(kow & " 2026-03-02 1 07:00-15:00 3 1 1|" & kow & " 2026-03-02 2 15:00-15:30 2 1 1|" & kow & " 2026-03-03 1 07:00-15:00 2 1 1", Godziny)
        ' Reading and saving the same file again must mark every row as already saved.
        Wczytaj(Okno.RadioButton_CzasPracy_ROGER, plik)
        Zapisz()
        Assert.Equal({"był taki zapis!", "był taki zapis!", "był taki zapis!"}, Kolumna(Okno.dt, "status"))
    End Sub

    <Fact>
    Public Sub Absences_from_csv_and_roger_are_written_by_the_procedure()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan")
        ' Set before Otworz so absence codes such as "url.wyp." are looked up among the database's
        ' absence types.
        JK_Rejestry.Rejestr_Zapisz("Własne kody nieobecności", "Nie")
        Otworz()
        Wczytaj(Okno.RadioButton_Nieobecnosci, Nowy_Plik(".csv", "Kowalski Jan;02.03.2026;06.03.2026;url.wyp.", "Kowalski Jan;09.03.2026;09.03.2026;xx", "Nowak Anna;02.03.2026;06.03.2026;url.wyp."))
        Zapisz()
        ' An unknown code reports a missing absence. A missing employee is reported with the name
        ' from the file.
        Assert.Equal({"zaimportowano", "pominięto!" & vbCrLf & "brak nieobecności", "pominięto!" & vbCrLf & "brak pracownika (Nowak Anna)"}, Kolumna(Okno.dt, "status"))

        Okno.RB_Akronim.Checked = True
        ' The Roger name is turned into the Optima absence type at save, in the same way as the
        ' read test shows.
        Wczytaj(Okno.RadioButton_Nieobecnosci_Roger, Nowy_Skoroszyt(Arkusz("N", W("Nazwisko", "Imie", "Kod", "Od", "Do", "Nazwa_do_importu"), W("Kowalski", "Jan", "KOW", New Date(2026, 3, 16), New Date(2026, 3, 20), "Urlop tacierzyński"))))
        Zapisz()
        Assert.Equal({"zaimportowano"}, Kolumna(Okno.dt, "status"))
        ' Each saved absence carries the same fixed description, in PNB_PnbId order.
        Assert.Equal(kow & " Urlop wypoczynkowy 2026-03-02 2026-03-06 Zapis powstał przy użyciu Import DorreLor|" & kow & " Urlop ojcowski 2026-03-16 2026-03-20 Zapis powstał przy użyciu Import DorreLor",
                     Sql("cdn_test1", "SELECT string_agg(PNB_PraId || ' ' || TNB_Nazwa || ' ' || to_char(PNB_OkresOd, 'YYYY-MM-DD') || ' ' || to_char(PNB_OkresDo, 'YYYY-MM-DD') || ' ' || PNB_Opis, '|' ORDER BY PNB_PnbId) FROM cdn.PracNieobec JOIN cdn.TypNieobec ON PNB_TnbId = TNB_TnbId"))
    End Sub

    <Fact>
    Public Sub Pay_rate_goes_into_the_newest_employment_row()
        Dim gor = Pracownik("GOR", "Górska", "Beata")
        ' A second employment row without a date of birth gets the higher PRE_PreId, so it is the
        ' newest row for GOR.
        Sql("cdn_test1", "INSERT INTO cdn.PracEtaty (PRE_PraId, PRE_Kod, PRE_Nazwisko, PRE_Imie1) VALUES (@p0, 'GOR', 'Górska', 'Beata')", gor)
        Pracownik("NOW", "Nowak", "Anna")
        Otworz()
        ' "1 250,50" uses a space between thousands and a decimal comma, and is expected to be
        ' stored as 1250.50.
        Wczytaj(Okno.RadioButton_Stawki, Nowy_Plik(".csv", "Górska Beata;GOR;1 250,50", "Brak Ktoś;BRK;100"))
        Zapisz()
        Assert.Equal({"zaimportowano", "pominięto!" & vbCrLf & "brak pracownika"}, Kolumna(Okno.dt, "status"))
        Okno.RB_Akronim.Checked = True
        ' With the acronym choice the first field "x" is ignored and the code NOW finds the
        ' employee.
        Wczytaj(Okno.RadioButton_Stawki, Nowy_Plik(".csv", "x;NOW;4300"))
        Zapisz()
        ' The older GOR row keeps 0.00. Only the newest row of each employee gets the rate.
        Assert.Equal("GOR 0.00|GOR 1250.50|NOW 4300.00", Sql("cdn_test1", "SELECT string_agg(PRE_Kod || ' ' || PRE_ETAStawka, '|' ORDER BY PRE_PreId) FROM cdn.PracEtaty"))
    End Sub
End Class
