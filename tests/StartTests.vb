Imports JK_Bibliotekax_4

Public Class StartTests
    Inherits Test_Okna

    <Fact>
    Public Sub Start_fills_the_zones_of_the_company_database_and_the_companies_of_the_config()
        ' The zone is inserted before Otworz because the zone list is read when the window starts.
        ' It is expected after the zones that cdn.sql provides.
        Sql("cdn_test1", "INSERT INTO cdn.DefinicjeStref (DST_Akronim, DST_Nazwa) VALUES ('noc', 'Praca nocna')")
        Otworz()
        Assert.Equal({"Czas pracy podstawowy", "Przerwa", "Praca w Polsce", "Praca w Niemczech", "Praca we Francji", "Praca nocna"}, Kolumna(CType(Okno.ComboBox_Strefa.DataSource, DataTable), "DST_Nazwa"))
        ' After start the first zone, value 1, is selected.
        Assert.Equal(1, Okno.ComboBox_Strefa.SelectedValue)
        ' Both companies come from the loaded configuration, and the first one is chosen at start.
        Assert.Equal({"Test1", "Test2"}, Okno.TSCB_Wielofirmowosc.Items.Cast(Of String).ToArray)
        Assert.Equal("Test1", Okno.TSCB_Wielofirmowosc.Text)
    End Sub

    <Fact>
    Public Sub Options_list_the_parameters_and_a_saved_value_is_read_by_the_next_import()
        Otworz()
        Dim domyslna As String = "", grupa_widoczna As Boolean
        ' The click opens the options window and blocks until it closes, so the test queues this
        ' code first. It then runs from the options window's own message loop once that window is
        ' open.
        Okno.BeginInvoke(Sub()
                             Dim opcje = Application.OpenForms.OfType(Of Form_Opcje).Single
                             Dim format = CType(opcje.Pola("Format pliku premii <CSV/XLS>"), ComboBox)
                             domyslna = format.Text
                             ' Checks that the group header "Dodatki CSV" is shown among the
                             ' window's labels.
                             grupa_widoczna = opcje.Controls.OfType(Of TableLayoutPanel).Single.Controls.OfType(Of Label).Any(Function(l) l.Text = "Dodatki CSV")
                             format.SelectedItem = "CSV"
                             ' Saving in the options window writes the value, which the next line
                             ' reads back from the registry.
                             opcje.Button_Zapisz.PerformClick()
                         End Sub)
        Okno._Form_Opcje.PerformClick()
        Assert.Equal("XLS", domyslna)
        Assert.True(grupa_widoczna)
        Assert.Equal("CSV", JK_Rejestry.Rejestr_Odczytaj("Format pliku premii <CSV/XLS>"))

        ' With one bonus, the CSV's second field becomes the single column "dod1 Nagroda sprint
        ' 1".
        JK_Rejestry.Rejestr_Zapisz("Ilość dodatków (1-8)", "1")
        ' Each line is name;amount;date. The amounts keep their text form, "250,5" included, and
        ' the date becomes the okres column.
        Dim dt = Wczytaj(Okno.RadioButton_Dodatki, Nowy_Plik(".csv", "Kowalski Jan;100;01.03.2026", "Nowak Anna;250,5;02.03.2026"))
        Assert.Equal({"100", "250,5"}, Kolumna(dt, "dod1 Nagroda sprint 1"))
        Assert.Equal({"2026-03-01", "2026-03-02"}, Kolumna(dt, "okres"))
    End Sub

    <Fact>
    Public Sub The_chosen_company_is_where_the_next_read_goes()
        ' The absence type exists only in cdn_test2, so the result shows which database was read.
        Sql("cdn_test2", "INSERT INTO cdn.TypNieobec (TNB_Akronim, TNB_Nazwa) VALUES ('zw.lek.', 'Zwolnienie lekarskie')")
        ' Written before Otworz so the window starts with this setting.
        JK_Rejestry.Rejestr_Zapisz("Własne kody nieobecności", "Nie")
        Otworz()
        Dim plik = Nowy_Plik(".csv", "Kowalski Jan;01.03.2026;05.03.2026;zw.lek.")
        ' With the first company chosen, the lookup does not find the type and reports the error
        ' text in that column.
        Assert.Equal("błąd odszukania nieobecności", Wczytaj(Okno.RadioButton_Nieobecnosci, plik).Rows(0)("nieobecność"))
        ' Changing the company sends later reads to the second database and saves the choice as
        ' "Firma".
        Okno.TSCB_Wielofirmowosc.SelectedIndex = 1
        Assert.Equal("Zwolnienie lekarskie", Wczytaj(Okno.RadioButton_Nieobecnosci, plik).Rows(0)("nieobecność"))
        Assert.Equal("Test2", JK_Rejestry.Rejestr_Odczytaj("Firma"))
    End Sub

    <Fact>
    Public Sub Each_import_type_switch_clears_the_grid_and_disables_saving()
        Otworz()
        ' One line of name;code;rate is enough for a rate import, so each pass can reload a grid
        ' before switching type.
        Dim plik = Nowy_Plik(".csv", "Kowalski Jan;KOW;100")
        For Each rodzaj In {Okno.RadioButton_Czas, Okno.RadioButton_Nieobecnosci, Okno.RadioButton_Dodatki, Okno.RadioButton_Diety}
            Wczytaj(Okno.RadioButton_Stawki, plik)
            Assert.True(Okno.Button_Zapisz.Enabled)
            Assert.NotNull(Okno.DataGridView1.DataSource)
            rodzaj.Checked = True
            ' Each switch empties the grid and turns saving off again.
            Assert.Null(Okno.DataGridView1.DataSource)
            Assert.False(Okno.Button_Zapisz.Enabled)
            Assert.Equal(rodzaj Is Okno.RadioButton_Czas, Okno.ComboBox_Strefa.Visible)
            ' Checking bonuses or allowances also checks RB_Atrybut. The other types leave it
            ' unchecked.
            Assert.Equal(rodzaj Is Okno.RadioButton_Dodatki Or rodzaj Is Okno.RadioButton_Diety, Okno.RB_Atrybut.Checked)
        Next
    End Sub

    <Fact>
    Public Sub No_file_chosen_says_so_and_disables_saving()
        Otworz()
        ' An empty path must not read anything. It only sets the label.
        Wczytaj(Okno.RadioButton_Czas, "")
        Assert.Equal("nie wybrałeś pliku do zaimportowania!", Okno.Label_Ostatnio.Text)
        Assert.False(Okno.Button_Zapisz.Enabled)
    End Sub

    <Fact>
    Public Sub Saving_as_the_program_runs_is_refused_by_the_licence_and_writes_nothing()
        ' The employee exists so that a refusal can only come from the licence check.
        Pracownik("KOW", "Kowalski", "Jan")
        Otworz()
        Wczytaj(Okno.RadioButton_Czas, Nowy_Plik(".csv", "Kowalski Jan;15.03.2026;07:00;15:00"))
        ' Clicks directly rather than through Zapisz, so the demo flag stays as Dispose and the
        ' program left it.
        Okno.Button_Zapisz.PerformClick()
        Assert.Equal("Wersja DEMO nie zapisuje danych do Optimy!", Module_Komunikat._Bledy_Ostatni_Komunikat)
        Assert.Equal(0L, Sql("cdn_test1", "SELECT count(*) FROM cdn.PracPracaDniGodz"))
    End Sub
End Class
