Imports JK_Bibliotekax_4

Public Class CsvTests
    Inherits Test_Okna

    <Fact>
    Public Sub Working_time_csv_gives_a_row_per_line()
        Otworz()
        Dim dt = Wczytaj(Okno.RadioButton_Czas, Nowy_Plik(".csv", "Kowalski Jan;15.03.2026;07:00;15:00", "Nowak Anna;2026-03-16;08:00;16:30"))
        Assert.Equal({"1", "2"}, Kolumna(dt, "Lp"))
        Assert.Equal({"Kowalski Jan", "Nowak Anna"}, Kolumna(dt, "pracownik"))
        Assert.Equal({"2026-03-15", "2026-03-16"}, Kolumna(dt, "data"))
        Assert.Equal({"07:00", "08:00"}, Kolumna(dt, "od"))
        Assert.Equal({"15:00", "16:30"}, Kolumna(dt, "do"))
        Assert.True(Okno.Button_Zapisz.Enabled)
    End Sub

    <Fact>
    Public Sub Absence_code_is_looked_up_by_two_letters_with_own_codes_and_whole_without()
        Otworz()
        Dim plik = Nowy_Plik(".csv", "Kowalski Jan;01.03.2026;05.03.2026;ur", "Nowak Anna;10.03.2026;12.03.2026;url.wyp.")
        Dim dt = Wczytaj(Okno.RadioButton_Nieobecnosci, plik)
        Assert.Equal({"Urlop macierzyński", "błąd odszukania nieobecności"}, Kolumna(dt, "nieobecność"))
        Assert.Equal({"2026-03-01", "2026-03-10"}, Kolumna(dt, "od"))
        Assert.Equal({"2026-03-05", "2026-03-12"}, Kolumna(dt, "do"))

        JK_Rejestry.Rejestr_Zapisz("Własne kody nieobecności", "Nie")
        Assert.Equal({"błąd odszukania nieobecności", "Urlop wypoczynkowy"}, Kolumna(Wczytaj(Okno.RadioButton_Nieobecnosci, plik), "nieobecność"))
    End Sub

    <Fact>
    Public Sub Pay_rates_csv_drops_the_spaces_of_the_amount()
        Otworz()
        ' The space used as a thousands separator is removed and the decimal comma kept, so "1
        ' 250,50" becomes "1250,50".
        Dim dt = Wczytaj(Okno.RadioButton_Stawki, Nowy_Plik(".csv", "Kowalski Jan;KOW;1 250,50", "Nowak Anna;NOW;4300"))
        Assert.Equal({"KOW", "NOW"}, Kolumna(dt, "akronim"))
        Assert.Equal({"1250,50", "4300"}, Kolumna(dt, "stawka"))
    End Sub

    <Fact>
    Public Sub Allowances_csv_reads_the_set_number_of_allowances_with_and_without_the_list_symbol()
        JK_Rejestry.Rejestr_Zapisz("Format pliku premii <CSV/XLS>", "CSV")
        JK_Rejestry.Rejestr_Zapisz("Ilość dodatków (1-8)", "2")
        Otworz()
        Dim dt = Wczytaj(Okno.RadioButton_Dodatki, Nowy_Plik(".csv", "Kowalski Jan;100;50;01.03.2026", "Nowak Anna;0;75,5;01.03.2026"))
        Assert.Equal({"Lp", "pracownik", "dod1 Nagroda sprint 1", "dod2 Nagroda sprint 2", "okres", "lista"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray)
        Assert.Equal({"50", "75,5"}, Kolumna(dt, "dod2 Nagroda sprint 2"))
        Assert.Equal({"", ""}, Kolumna(dt, "lista"))

        JK_Rejestry.Rejestr_Zapisz("Czy plik premii zawiera symbol listy płac <Tak/Nie>", "Tak")
        dt = Wczytaj(Okno.RadioButton_Dodatki, Nowy_Plik(".csv", "Kowalski Jan;100;50;01.03.2026;LP/1", "Nowak Anna;0;75,5;01.03.2026;LP/2"))
        Assert.Equal({"LP/1", "LP/2"}, Kolumna(dt, "lista"))
        ' Dates given as dd.MM.yyyy come out as yyyy-MM-dd.
        Assert.Equal({"2026-03-01", "2026-03-01"}, Kolumna(dt, "okres"))
    End Sub

    <Fact>
    Public Sub A_malformed_line_disables_saving_and_a_short_one_ends_the_import()
        Otworz()
        Dim dt = Wczytaj(Okno.RadioButton_Czas, Nowy_Plik(".csv", "Kowalski Jan;15.03.2026;07:00;15:00", """Nowak"" Anna"";16.03.2026;08:00;16:00"))
        Assert.Equal("nie udało się poprawnie zaimportować danych!", Okno.Label_Ostatnio.Text)
        Assert.False(Okno.Button_Zapisz.Enabled)
        Assert.Equal(1, dt.Rows.Count)

        Wczytaj(Okno.RadioButton_Czas, Nowy_Plik(".csv", "Kowalski Jan;15.03.2026"))
        Assert.Equal("nie udało się zaimportować danych!", Okno.Label_Ostatnio.Text)
        Assert.Null(Okno.DataGridView1.DataSource)
    End Sub
End Class
