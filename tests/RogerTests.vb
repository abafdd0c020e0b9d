Imports JK_Bibliotekax_4

Public Class RogerTests
    Inherits Test_Okna

    ''' <summary>
    ''' Each call writes a new workbook. The Od and Do values are dates on 1899-12-30, which
    ''' Nowy_Skoroszyt stores as a fraction of a day with the time style, so 07:00 is stored as
    ''' about 0.29167.
    ''' </summary>
    Private Shared Function Czas_Roger() As String
        Return Nowy_Skoroszyt(Arkusz("Eksport", W("Nazwisko", "Imie", "Kod", "Data", "Od", "Do", "Strefa"),
                                                W("Kowalski", "Jan", "KOW", New Date(2026, 3, 2), New Date(1899, 12, 30, 7, 0, 0), New Date(1899, 12, 30, 15, 0, 0), "praca.pdst"),
                                                W("Nowak", "Anna", "NOW", New Date(2026, 3, 2), New Date(1899, 12, 30, 8, 30, 0), New Date(1899, 12, 30, 9, 0, 0), "przerwa")))
    End Function

    <Fact>
    Public Sub Roger_time_reads_date_times_and_zone_by_each_identification()
        Otworz()
        ' With the default identification the pracownik column is "Nazwisko Imie", and Lp numbers
        ' the rows from 1.
        Dim dt = Wczytaj(Okno.RadioButton_CzasPracy_ROGER, Czas_Roger)
        Assert.Equal({"1", "2"}, Kolumna(dt, "Lp"))
        Assert.Equal({"Kowalski Jan", "Nowak Anna"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"2026-03-02", "2026-03-02"}, Kolumna(dt, "data"))
        ' The stored fractions come back as clock times, for example 7/24 of a day becomes
        ' 07:00:00 and 8.5/24 becomes 08:30:00.
        Assert.Equal({"07:00:00", "08:30:00"}, Kolumna(dt, "od"))
        Assert.Equal({"15:00:00", "09:00:00"}, Kolumna(dt, "do"))
        Assert.Equal({"praca.pdst", "przerwa"}, Kolumna(dt, "strefa"))
        ' The pracownik text is built while the file is read, so after changing the identification
        ' the file has to be read again to see "Imie Nazwisko".
        Okno.RB_Imie.Checked = True
        Assert.Equal({"Jan Kowalski", "Anna Nowak"}, Kolumna(Wczytaj(Okno.RadioButton_CzasPracy_ROGER, Czas_Roger), "pracownik"))
        ' With the acronym choice the Kod column alone names the employee.
        Okno.RB_Akronim.Checked = True
        Assert.Equal({"KOW", "NOW"}, Kolumna(Wczytaj(Okno.RadioButton_CzasPracy_ROGER, Czas_Roger), "pracownik"))
    End Sub

    <Fact>
    Public Sub Roger_absences_map_the_roger_name_to_the_absence_type_name()
        Otworz()
        ' The identification is set before reading because the read builds the pracownik column
        ' from it.
        Okno.RB_Akronim.Checked = True
        ' Mixes real date cells in the first row with "dd.MM.yyyy" text in the others. Both kinds
        ' are expected in the table as yyyy-MM-dd.
        Dim plik = Nowy_Skoroszyt(Arkusz("Nieobecnosci", W("Nazwisko", "Imie", "Kod", "Od", "Do", "Nazwa_do_importu"),
                                                         W("Kowalski", "Jan", "KOW", New Date(2026, 3, 2), New Date(2026, 3, 6), "Urlop wypoczynkowy"),
                                                         W("Nowak", "Anna", "NOW", "09.03.2026", "10.03.2026", "Urlop tacierzyński"),
                                                         W("Nowak", "Anna", "NOW", "11.03.2026", "11.03.2026", "Szkolenie")))
        Dim dt = Wczytaj(Okno.RadioButton_Nieobecnosci_Roger, plik)
        Assert.Equal({"KOW", "NOW", "NOW"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"2026-03-02", "2026-03-09", "2026-03-11"}, Kolumna(dt, "od"))
        Assert.Equal({"2026-03-06", "2026-03-10", "2026-03-11"}, Kolumna(dt, "do"))
        ' The Roger name "Urlop tacierzyński" is expected as "Urlop ojcowski". An unknown name
        ' such as "Szkolenie" still gives a row, with the error text in place of a type.
        Assert.Equal({"Urlop wypoczynkowy", "Urlop ojcowski", "błąd odszukania nieobecności"}, Kolumna(dt, "nieobecność"))
    End Sub

    <Fact>
    Public Sub Summaries_read_the_columns_the_save_uses()
        Otworz()
        ' Numbers are written with invariant "." decimals, so 7.5 is stored as 7.5. The first row
        ' has real dates, the second has dd.MM.yyyy text.
        Dim plik = Nowy_Skoroszyt(Arkusz("Zestawienia", W("pracownik", "data od", "data do", "praca dni", "praca godziny", "godziny nocne", "praca w swieta", "praca w dni wolne", "nadgodziny 50", "nadgodziny 100"),
                                                        W("KOW", New Date(2026, 3, 1), New Date(2026, 3, 31), 21, 168, 7.5, 0, 8, 2.25, 0),
                                                        W("NOW", "01.03.2026", "31.03.2026", 20, 160, 0, 0, 0, 0, 4)))
        Dim dt = Wczytaj(Okno.RadioButton_Zestawienia, plik)
        Assert.Equal({"KOW", "NOW"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"2026-03-01", "2026-03-01"}, Kolumna(dt, "data od"))
        Assert.Equal({"2026-03-31", "2026-03-31"}, Kolumna(dt, "data do"))
        Assert.Equal({"21", "20"}, Kolumna(dt, "praca dni"))
        ' The 7.5 stored in the sheet is expected back in the table as "7,5".
        Assert.Equal({"7,5", "0"}, Kolumna(dt, "godziny nocne"))
        Assert.Equal({"0", "4"}, Kolumna(dt, "nadgodziny 100"))
        ' A summaries read must not add the premium column that other import types use.
        Assert.False(dt.Columns.Contains("dod0 Premia"))
    End Sub

    <Fact>
    Public Sub A_workbook_without_a_needed_column_gives_the_error_and_disables_saving()
        Otworz()
        ' The sheet has only four columns, so it lacks columns that each of the three Excel import
        ' types needs.
        Dim plik = Nowy_Skoroszyt(Arkusz("Eksport", W("Nazwisko", "Imie", "Kod", "Data"), W("Kowalski", "Jan", "KOW", New Date(2026, 3, 2))))
        For Each rodzaj In {Okno.RadioButton_CzasPracy_ROGER, Okno.RadioButton_Nieobecnosci_Roger, Okno.RadioButton_Zestawienia}
            ' Cleared on each pass so the assertion sees only the message from this read.
            Module_Komunikat._Bledy_Ostatni_Komunikat = ""
            Wczytaj(rodzaj, plik)
            ' Every one of the three types must report an error and leave saving off.
            Assert.NotEqual("", Module_Komunikat._Bledy_Ostatni_Komunikat)
            Assert.False(Okno.Button_Zapisz.Enabled)
        Next
    End Sub
End Class
