Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Module1
Imports JK_Bibliotekax_4.JK_Struktury.MyApp_Par_Dodatkowe_Class
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.JK_Wielofirmowosc_Module

Partial Public Class JK_Import_DorreLor
    Inherits JK_Bibliotekax_4.Form_Pusta

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Load reads several of these keys back by their exact text, so renaming a key here means
        ' renaming it there too, or the saved value is no longer found.
        MyApp_Par_Dodatkowe.AddNew("Własne kody nieobecności", "Tak")
        MyApp_Par_Dodatkowe.AddNew("Format pliku premii <CSV/XLS>", "XLS", "Wspólne", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"CSV", "XLS"})

        'utworzenie nowego parametru Listy w przeglądarce
        MyApp_Par_Dodatkowe.AddNew("ROGER - Mapowanie stref pracy (<1 strefa Roger>;<strefa Optima>#<2 strefa Roger>;<strefa Optima>#...", "praca.pdst;praca.pdst#przerwa;przerwa", "ROGER RCP")
        ' Same format as the zone mapping above: '#' separates pairs and ';' separates the source
        ' name from the target name. The default holds three pairs, e.g. "Urlop wypoczynkowy" maps
        ' to "url.wyp.".
        MyApp_Par_Dodatkowe.AddNew("ROGER - Mapowanie nieobecności (kolumna: Nazwa_do_importu) (<1 nieobecność Roger>;<nieobecność Optima>#<2 nieobecność Roger>;<nieobecność Optima>#...", "Urlop tacierzyński;url.ojcowski#Urlop macierzyński;url.macierz.#Urlop wypoczynkowy;url.wyp.", "ROGER RCP")

        MyApp_Par_Dodatkowe.AddNew("Ilość dodatków (1-8)", "8", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 1", "Nagroda sprint 1", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 2", "Nagroda sprint 2", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 3", "Nagroda sprint 3", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 4", "Nagroda release 1", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 5", "Nagroda release 2", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 6", "Nagroda release 3", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 7", "premia handlowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 8", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 9", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 10", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 11", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 12", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 13", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 14", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew("Dodatek 15", "Nagroda uznaniowa", "Dodatki CSV")

        MyApp_Par_Dodatkowe.AddNew("Czy plik premii zawiera symbol listy płac <Tak/Nie>", "Nie", "Wspólne", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"Tak", "Nie"})

        MyApp_Par_Dodatkowe.AddNew("Lista dodatków rozdzielona średnikiem (Premia;Delegacja;..)", "Premia;Delegacja;PZU", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew("Nazwa kolumny (XLS) zawierająca informacje o pracowniku", "Akronim", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew("Nazwa kolumny (XLS) zawierająca informacje o okresie wypłaty", "Okres", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew("Nazwa kolumny (XLS) zawierająca informacje o symbolu listy płac", "Lista", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew("Czy importować zerowe dodatki (XLS) <Tak/Nie>", "Nie", "Dodatki XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Atrybut wiążący pracownika z plikiem", "Nazwisko_Imie", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew("Importuj premie jako aktualizację <Tak/Nie>", "Tak", "Dodatki XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Importuj dodatki bez daty zakończenia wypłacania (działa przy ustawionym Importuj premie jako aktualizację na TAK) <Tak/Nie>", "Tak", "Dodatki XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"Tak", "Nie"})

        'Domyślna nazwa strefy monday.com
        MyApp_Par_Dodatkowe.AddNew("monday.com - Domyślna strefa pracy", "Czas pracy podstawowy", "monday.com")

        MyApp_Par_Dodatkowe.AddNew("Nazwa arkusza danych", "Czas pracy", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew("Kolumna Pracownik", "Pracownik", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew("Godzina startu pracy pracowników (HH:mm)", "07:00", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew("Czy arkusz zawiera dla Czas pracy kolumne wydział", "Nie", "Czas pracy XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Kolumna Czas pracy - wydział", "Wydział", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew("Czy arkusz zawiera dla Czas pracy kolumne projekt", "Nie", "Czas pracy XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Kolumna Czas pracy - projekt", "Projekt", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew("Zamień w projekcie znak na inny (.^_)", ".^_", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew("Format daty", "dd.MM.rrrr", "Czas pracy XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"dd.MM.rrrr", "rrrr-MM-dd", "MM.dd.rrrr", "MM-dd-rrrr"})

        MyApp_Par_Dodatkowe.AddNew("Nazwa arkusza Zmiana strefy pracy", "ODDELEGOWANIE", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew("Zakres danych z nagłówkami przy imporcie Zmiana strefy pracy", "B4:Z1000", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew("Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", "Nazwisko + Imię + data urodzenia", "Zmiana strefy pracy")

        MyApp_Par_Dodatkowe.AddNew("Rodzaj kolumny łączonej (Akronim/Kod pracownika)", "pojedyncza kolumna", "Kolumny akronimu", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"pojedyncza kolumna", "Imię + Nazwisko", "Nazwisko + Imię", "Nazwisko + Imię + DataUrodzenia"})

        ' The default lists column names separated by '^'.
        MyApp_Par_Dodatkowe.AddNew("Lista kolumn zmieniająca strefę pracy na STREFA 1", "TERMIN URLOPU WYPOCZYNKOWEGO^TERMIN URLOPU BEZPŁATNEGO^TERMIN INNYCH NIEOBECNOŚCI", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew("STREFA 1 - Akronim strefy", "Polska", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew("Lista kolumn zmieniająca strefę pracy na STREFA 2", "BRAK", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew("STREFA 2 - Akronim strefy", "Niemcy", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew("Lista kolumn zmieniająca strefę pracy na STREFA 3", "BRAK", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew("STREFA 3 - Akronim strefy", "Francja", "Zmiana strefy pracy")

        'diety kierowców
        MyApp_Par_Dodatkowe.AddNew("Nazwa arkusza danych diet kierowców", "Diety_kierowców", "Diety kierowców")
        MyApp_Par_Dodatkowe.AddNew("Nazwa kolumny diet kierowców", "Diety", "Diety kierowców")
        MyApp_Par_Dodatkowe.AddNew("Czy sumować diety wg kraju dla pracownika <Tak/Nie>", "Tak", "Diety kierowców", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Czy sumować diety do jednej pozycji dla pracownika <Tak/Nie>", "Tak", "Diety kierowców", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew("Czy import diet zapisywać jako cały miesiąc czy jako osobne zapisy", "jako cały miesiąc", "Diety kierowców", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.LISTA_JEDN, {"jako cały miesiąc", "jako osobne zapisy"})

        AddHandler TSCB_Wielofirmowosc.SelectedIndexChanged, AddressOf TSCB_Wielofirmowosc_SelectedIndexChanged

        Ustal_Connection(Me, True, "KB;KP", True)
        ' End stops the whole application at once, not just this form, when Tag is False after the
        ' connection setup; Load never runs in that case.
        If Me.Tag = False Then End

    End Sub
#Region "Zaznaczanie trybu importu"

    ''' <summary>
    ''' CheckedChanged also fires on the button being unchecked, so the Checked test limits the
    ''' reset to the newly chosen mode. Time is the only mode that shows the zone selector.
    ''' </summary>
    Private Sub RadioButton_Czas_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Czas.CheckedChanged
        If RadioButton_Czas.Checked Then
            Label_Rok_Miesiac.Visible = False
            NumericUpDown_Rok.Visible = False
            ComboBox_Miesiac.Visible = False
            RB_Laczona.Enabled = False
            RB_Atrybut.Enabled = False
            RB_Atrybut.Checked = False

            Label_Strefa.Visible = True
            ComboBox_Strefa.Visible = True

            Wyczysc_Dane()
            Button_Zapisz.Enabled = False

        End If
    End Sub

    Private Sub RadioButton_Nieobecnosci_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Nieobecnosci.CheckedChanged
        If RadioButton_Nieobecnosci.Checked Then
            Label_Rok_Miesiac.Visible = False
            NumericUpDown_Rok.Visible = False
            ComboBox_Miesiac.Visible = False
            RB_Laczona.Enabled = False
            RB_Atrybut.Enabled = False
            RB_Atrybut.Checked = False

            Label_Strefa.Visible = False
            ComboBox_Strefa.Visible = False

            Wyczysc_Dane()
            Button_Zapisz.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' The allowances and per-diem modes enable and check RB_Atrybut, while time and absences
    ''' uncheck it. RB_Laczona stays disabled in every mode.
    ''' </summary>
    Private Sub RadioButton_Dodatki_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Dodatki.CheckedChanged
        If RadioButton_Dodatki.Checked Then
            Label_Rok_Miesiac.Visible = False
            NumericUpDown_Rok.Visible = False
            ComboBox_Miesiac.Visible = False
            RB_Laczona.Enabled = False
            RB_Atrybut.Enabled = True
            RB_Atrybut.Checked = True

            Label_Strefa.Visible = False
            ComboBox_Strefa.Visible = False
            Wyczysc_Dane()
            Button_Zapisz.Enabled = False

        End If
    End Sub

    Private Sub RadioButton_Diety_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Diety.CheckedChanged
        If RadioButton_Diety.Checked Then
            Label_Rok_Miesiac.Visible = False
            NumericUpDown_Rok.Visible = False
            ComboBox_Miesiac.Visible = False
            RB_Laczona.Enabled = False
            RB_Atrybut.Enabled = True
            RB_Atrybut.Checked = True

            Label_Strefa.Visible = False
            ComboBox_Strefa.Visible = False
            Wyczysc_Dane()
            Button_Zapisz.Enabled = False

        End If
    End Sub
#End Region


    Private Sub JK_Import_DorreLor_Load(sender As Object, e As EventArgs) Handles Me.Load

        SS_Dolny.Visible = True
        _Czy_Wersja_Demo = _Czy_Wersja_Demo
        JK_OPT_Wielofirmowosc(Me, True)

        ' The combo shows DST_Nazwa while SelectedValue is DST_DstId, so code reading the
        ' selection gets the zone id, not its name.
        ComboBox_Strefa.DataSource = Tabela_Select("DST_DstId, DST_Nazwa", "CDN.DefinicjeStref", "", "", False, 0)
        ComboBox_Strefa.DisplayMember = "DST_Nazwa"
        ComboBox_Strefa.ValueMember = "DST_DstId"

        ' Columns are cleared as well as rows, so no designer or earlier column is left before
        ' data is bound.
        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()

        ' Dots in the saved column names are turned into '#', e.g. "Nr.ew" becomes "Nr#ew"; any
        ' lookup using these names must use the same form.
        _Kolumna_Pracownika = Rejestr_Odczytaj("Nazwa kolumny (XLS) zawierająca informacje o pracowniku", False).ToString().Trim.Replace(".", "#")
        _Kolumna_Okres = Rejestr_Odczytaj("Nazwa kolumny (XLS) zawierająca informacje o okresie wypłaty", False).ToString().Trim.Replace(".", "#")
        _Kolumna_Lista = Rejestr_Odczytaj("Nazwa kolumny (XLS) zawierająca informacje o symbolu listy płac", False).ToString().Trim.Replace(".", "#")
        _Kolumna_ListaDodatkow = Rejestr_Odczytaj("Lista dodatków rozdzielona średnikiem (Premia;Delegacja;..)", False).ToString().Trim.Replace(".", "#")
        ' Only "TAK" in any letter case, after trimming, counts as yes; "Nie", an empty value or
        ' any other text gives False.
        _Czy_Importowac_Zerowe_Dodatki = IIf(Rejestr_Odczytaj("Czy importować zerowe dodatki (XLS) <Tak/Nie>", False).ToString().Trim.ToUpper = "TAK", True, False)
        ' This replaces the True default. Any value other than "XLS" in any case, including "CSV"
        ' or an empty value, sets False.
        czy_dodatki_XLS = Rejestr_Odczytaj("Format pliku premii <CSV/XLS>", False).ToString().ToUpper.Trim = "XLS"

        ' The comparison gives a Boolean but the field is a String, so it holds "True" or "False",
        ' never "TAK"; any reader of this field must compare against those texts.
        _Importuj_Jako_Aktualizacja = Rejestr_Odczytaj("Importuj premie jako aktualizację <Tak/Nie>", False).ToString().Trim.ToUpper = "TAK"
        ' Uses the same TAK test. The label ties this option to the update option being TAK, but
        ' this line reads it on its own.
        Importuj_Bez_Daty_Konca = Rejestr_Odczytaj("Importuj dodatki bez daty zakończenia wypłacania (działa przy ustawionym Importuj premie jako aktualizację na TAK) <Tak/Nie>", False).ToString().Trim.ToUpper = "TAK"

        ' This stays disabled on every load, whatever mode is selected.
        CheckBox_All_Files.Enabled = False


    End Sub

    Private Sub Wyczysc_Dane()
        DataGridView1.DataSource = Nothing

    End Sub


End Class
