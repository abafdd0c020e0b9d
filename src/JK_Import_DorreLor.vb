' Hosts a form for importing several kinds of data from files: work time, absences, allowances,
' driver per diems and work zone changes. The constructor registers every configurable parameter
' with MyApp_Par_Dodatkowe, sets up the database connection and ends the application if that
' fails. Load reads some of those parameters back through Rejestr_Odczytaj into private fields and
' fills the zone list from CDN.DefinicjeStref. Each import-type radio button sets which extra
' controls are shown or enabled. It also clears the grid and disables saving, so data loaded for
' one type cannot be saved under another.
Imports JK_Bibliotekax_4.JK_CompresionLib
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.JK_Struktury
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports System.Windows
Imports JK_Bibliotekax_4.JK_Subroutines
Imports JK_Bibliotekax_4.JK_StringBuilder
Imports JK_Bibliotekax_4.JK_Module1
Imports System.Xml.Serialization
Imports JK_Bibliotekax_4

Partial Public Class JK_Import_DorreLor
    Inherits JK_Bibliotekax_4.Form_Pusta

    ''' <summary>
    ''' Starts as True, but Load always overwrites it. It is True only when the premium file format
    ''' parameter reads "XLS" after trimming and upper-casing, so " xls " gives True and "CSV" gives
    ''' False.
    ''' </summary>
    Private czy_dodatki_XLS As Boolean = True


    Public dt As New DataTable

    ''' <summary>
    ''' Declared as String, but Load assigns it the result of a Boolean comparison, so after Load it
    ''' holds the text "True" or "False".
    ''' </summary>
    Public _Importuj_Jako_Aktualizacja As String = ""

    ''' <summary>
    ''' Set in Load: True only when its parameter, trimmed and upper-cased, equals "TAK".
    ''' </summary>
    Public Importuj_Bez_Daty_Konca As Boolean
    ''' <summary>
    ''' These defaults only last until Load, which replaces each one with its parameter value,
    ''' trimmed and with every "." turned into "#". For example, "Nr.Listy" becomes "Nr#Listy".
    ''' </summary>
    Private _Kolumna_Pracownika As String = "akronim"
    Private _Kolumna_Lista As String = "Lista"
    Private _Kolumna_Okres As String = "Okres"
    ''' <summary>
    ''' Holds the semicolon-separated allowance names, for example "Premia;Delegacja;PZU", after the
    ''' same dot-to-hash replacement.
    ''' </summary>
    Private _Kolumna_ListaDodatkow As String = ""
    ''' <summary>
    ''' Set in Load: True only for a "Tak" value in any letter case; anything else, including an
    ''' empty value, leaves it False.
    ''' </summary>
    Private _Czy_Importowac_Zerowe_Dodatki As Boolean = False

    Public WithEvents Button_Zapisz As Button
    Friend WithEvents RadioButton_Czas As RadioButton
    Friend WithEvents RadioButton_Nieobecnosci As RadioButton
    Friend WithEvents RadioButton_Dodatki As RadioButton
    Friend WithEvents ComboBox_Strefa As ComboBox
    Friend WithEvents Label_Strefa As Label
    ''' <summary>
    ''' This is the grid that Wyczysc_Dane unbinds whenever the import type changes.
    ''' </summary>
    Public WithEvents DataGridView1 As DataGridView
    Friend WithEvents CheckBox_All_Files As CheckBox
    Friend WithEvents RB_Atrybut As RadioButton
    Friend WithEvents RB_Laczona As RadioButton
    ''' <summary>
    ''' The year and month controls are shown only while the zone change import is selected.
    ''' </summary>
    Friend WithEvents NumericUpDown_Rok As NumericUpDown
    Friend WithEvents Label_Rok_Miesiac As Label
    Friend WithEvents ComboBox_Miesiac As ComboBox
    Friend WithEvents RadioButton_Diety As RadioButton


    Sub New()

        InitializeComponent()

        ' Each parameter is identified only by its display text. The texts read in Load must match
        ' the ones registered here exactly, so renaming one means renaming the other. The optional
        ' arguments give a group name and, for combo parameters, the list of allowed values.
        MyApp_Par_Dodatkowe.AddNew(False, "Własne kody nieobecności", "Tak")

        ' A combo parameter limited to "CSV" and "XLS". Load treats any value other than XLS as
        ' CSV.
        MyApp_Par_Dodatkowe.AddNew(False, "Format pliku premii <CSV/XLS>", "XLS", "Wspólne", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"CSV", "XLS"})

        ' Per its label, the mapping is a list of pairs separated by "#", with each source and
        ' target separated by ";". The default therefore gives two pairs: praca.pdst to
        ' praca.pdst, and przerwa to przerwa.
        MyApp_Par_Dodatkowe.AddNew(False, "ROGER - Mapowanie stref pracy (<1 strefa Roger>;<strefa Optima>#<2 strefa Roger>;<strefa Optima>#...", "praca.pdst;praca.pdst#przerwa;przerwa", "ROGER RCP")

        ' Uses the same pair format for absence names taken from the Nazwa_do_importu column.
        MyApp_Par_Dodatkowe.AddNew(False, "ROGER - Mapowanie nieobecności (kolumna: Nazwa_do_importu) (<1 nieobecność Roger>;<nieobecność Optima>#<2 nieobecność Roger>;<nieobecność Optima>#...", "Urlop tacierzyński;url.ojcowski#Urlop macierzyński;url.macierz.#Urlop wypoczynkowy;url.wyp.", "ROGER RCP")


        MyApp_Par_Dodatkowe.AddNew(False, "Ilość dodatków (1-8)", "8", "Dodatki CSV")


        ' Fifteen numbered allowance slots are registered below, each with its own default name.
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 1", "Nagroda sprint 1", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 2", "Nagroda sprint 2", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 3", "Nagroda sprint 3", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 4", "Nagroda release 1", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 5", "Nagroda release 2", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 6", "Nagroda release 3", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 7", "premia handlowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 8", "Nagroda uznaniowa", "Dodatki CSV")

        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 9", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 10", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 11", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 12", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 13", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 14", "Nagroda uznaniowa", "Dodatki CSV")
        MyApp_Par_Dodatkowe.AddNew(False, "Dodatek 15", "Nagroda uznaniowa", "Dodatki CSV")


        ' This Tak/Nie switch belongs to the shared group rather than the XLS allowance group.
        MyApp_Par_Dodatkowe.AddNew(False, "Czy plik premii zawiera symbol listy płac <Tak/Nie>", "Nie", "Wspólne", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"Tak", "Nie"})


        ' This list and the three column-name parameters after it are the ones Load copies into
        ' the _Kolumna_ fields.
        MyApp_Par_Dodatkowe.AddNew(False, "Lista dodatków rozdzielona średnikiem (Premia;Delegacja;..)", "Premia;Delegacja;PZU", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew(False, "Nazwa kolumny (XLS) zawierająca informacje o pracowniku", "Akronim", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew(False, "Nazwa kolumny (XLS) zawierająca informacje o okresie wypłaty", "Okres", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew(False, "Nazwa kolumny (XLS) zawierająca informacje o symbolu listy płac", "Lista", "Dodatki XLS")


        MyApp_Par_Dodatkowe.AddNew(False, "Czy importować zerowe dodatki (XLS) <Tak/Nie>", "Nie", "Dodatki XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew(False, "Atrybut wiążący pracownika z plikiem", "Nazwisko_Imie", "Dodatki XLS")
        MyApp_Par_Dodatkowe.AddNew(False, "Importuj premie jako aktualizację <Tak/Nie>", "Tak", "Dodatki XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"Tak", "Nie"})
        ' According to its label, this flag only applies when the import-as-update parameter above
        ' is Tak.
        MyApp_Par_Dodatkowe.AddNew(False, "Importuj dodatki bez daty zakończenia wypłacania (działa przy ustawionym Importuj premie jako aktualizację na TAK) <Tak/Nie>", "Tak", "Dodatki XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"Tak", "Nie"})


        MyApp_Par_Dodatkowe.AddNew(False, "monday.com - Domyślna strefa pracy", "Czas pracy podstawowy", "monday.com")


        MyApp_Par_Dodatkowe.AddNew(False, "Nazwa arkusza danych", "Czas pracy", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew(False, "Kolumna Pracownik", "Pracownik", "Czas pracy XLS")
        ' The start hour is expected in HH:mm form, for example "07:00".
        MyApp_Par_Dodatkowe.AddNew(False, "Godzina startu pracy pracowników (HH:mm)", "07:00", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew(False, "Czy arkusz zawiera dla Czas pracy kolumne wydział", "Nie", "Czas pracy XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"Tak", "Nie"})

        MyApp_Par_Dodatkowe.AddNew(False, "Kolumna Czas pracy - wydział", "Wydział", "Czas pracy XLS")


        MyApp_Par_Dodatkowe.AddNew(False, "Czy arkusz zawiera dla Czas pracy kolumne projekt", "Nie", "Czas pracy XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew(False, "Kolumna Czas pracy - projekt", "Projekt", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew(False, "Zamień w projekcie znak na inny (.^_)", ".^_", "Czas pracy XLS")
        MyApp_Par_Dodatkowe.AddNew(False, "Format daty", "dd.MM.rrrr", "Czas pracy XLS", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"dd.MM.rrrr", "rrrr-MM-dd", "MM.dd.rrrr", "MM-dd-rrrr"})

        MyApp_Par_Dodatkowe.AddNew(False, "Nazwa arkusza Zmiana strefy pracy", "ODDELEGOWANIE", "Zmiana strefy pracy")
        ' The default range B4:Z1000 gives the cells, header row included, that are read for a
        ' zone change import.
        MyApp_Par_Dodatkowe.AddNew(False, "Zakres danych z nagłówkami przy imporcie Zmiana strefy pracy", "B4:Z1000", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew(False, "Nazwy kolumn zawierającej łączony Akronim/Kod pracownika", "Nazwisko + Imię + data urodzenia", "Zmiana strefy pracy")
        ' Offers the ways an employee key can be built: one column, or first name, surname and
        ' birth date combined in the listed orders.
        MyApp_Par_Dodatkowe.AddNew(False, "Rodzaj kolumny łączonej (Akronim/Kod pracownika)", "pojedyncza kolumna", "Kolumny akronimu", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"pojedyncza kolumna", "Imię + Nazwisko", "Nazwisko + Imię", "Nazwisko + Imię + DataUrodzenia"})

        ' Per its label, each zone's column list is separated by "^". The default for zone 1 names
        ' three columns.
        MyApp_Par_Dodatkowe.AddNew(False, "Lista kolumn zmieniająca strefę pracy na STREFA 1", "TERMIN URLOPU WYPOCZYNKOWEGO^TERMIN URLOPU BEZPŁATNEGO^TERMIN INNYCH NIEOBECNOŚCI", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew(False, "STREFA 1 - Akronim strefy", "Polska", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew(False, "Lista kolumn zmieniająca strefę pracy na STREFA 2", "BRAK", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew(False, "STREFA 2 - Akronim strefy", "Niemcy", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew(False, "Lista kolumn zmieniająca strefę pracy na STREFA 3", "BRAK", "Zmiana strefy pracy")
        MyApp_Par_Dodatkowe.AddNew(False, "STREFA 3 - Akronim strefy", "Francja", "Zmiana strefy pracy")


        MyApp_Par_Dodatkowe.AddNew(False, "Nazwa arkusza danych diet kierowców", "Diety_kierowców", "Diety kierowców")


        MyApp_Par_Dodatkowe.AddNew(False, "Nazwa kolumny diet kierowców", "Diety", "Diety kierowców")
        ' These two Tak/Nie switches control how per diems are summed for an employee: by country,
        ' or into a single item.
        MyApp_Par_Dodatkowe.AddNew(False, "Czy sumować diety wg kraju dla pracownika <Tak/Nie>", "Tak", "Diety kierowców", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew(False, "Czy sumować diety do jednej pozycji dla pracownika <Tak/Nie>", "Tak", "Diety kierowców", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"Tak", "Nie"})
        MyApp_Par_Dodatkowe.AddNew(False, "Czy import diet zapisywać jako cały miesiąc czy jako osobne zapisy", "jako cały miesiąc", "Diety kierowców", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, {"jako cały miesiąc", "jako osobne zapisy"})


        ' This handler is attached with AddHandler rather than a Handles clause. It runs after all
        ' parameters are registered.
        AddHandler TSCB_Wielofirmowosc.SelectedIndexChanged, AddressOf TSCB_Wielofirmowosc_SelectedIndexChanged

        Ustal_Connection(Me, True, "KB;KP", True)
        ' End stops the whole application, not just this form. Without a usable connection the
        ' program never reaches Load.
        If Me.Tag = False Then
            End
        End If
    End Sub

    Private Sub RadioButton_Czas_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Czas.CheckedChanged
        ' CheckedChanged also fires on the button being unchecked. This test makes only the newly
        ' selected type's handler change the layout.
        If RadioButton_Czas.Checked = True Then
            Label_Rok_Miesiac.Visible = False
            NumericUpDown_Rok.Visible = False
            ComboBox_Miesiac.Visible = False
            RB_Laczona.Enabled = False
            RB_Atrybut.Enabled = False
            ' Unchecking the attribute option stops a disabled option from staying selected when
            ' the type changes.
            RB_Atrybut.Checked = False
            Label_Strefa.Visible = True
            ComboBox_Strefa.Visible = True
            ' Clearing the grid and disabling save means data loaded for the previous type cannot
            ' be saved as work time.
            Wyczysc_Dane()
            Button_Zapisz.Enabled = False
        End If
    End Sub

    Private Sub RadioButton_Nieobecnosci_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Nieobecnosci.CheckedChanged
        If RadioButton_Nieobecnosci.Checked = True Then
            Label_Rok_Miesiac.Visible = False
            NumericUpDown_Rok.Visible = False
            ComboBox_Miesiac.Visible = False
            RB_Laczona.Enabled = False
            RB_Atrybut.Enabled = False
            RB_Atrybut.Checked = False
            ' Absences use neither the zone list nor the year and month controls, so all of them
            ' are hidden.
            Label_Strefa.Visible = False
            ComboBox_Strefa.Visible = False
            Wyczysc_Dane()
            Button_Zapisz.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Allowances and per diems both enable and check the attribute option. The combined-column
    ''' option is enabled only by the zone change.
    ''' </summary>
    Private Sub RadioButton_Dodatki_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Dodatki.CheckedChanged
        If RadioButton_Dodatki.Checked = True Then
            Label_Rok_Miesiac.Visible = False
            NumericUpDown_Rok.Visible = False
            ComboBox_Miesiac.Visible = False
            RB_Laczona.Enabled = False
            RB_Atrybut.Enabled = True
            ' The attribute option is checked as well as enabled, so allowances start with
            ' employee matching by attribute.
            RB_Atrybut.Checked = True
            Label_Strefa.Visible = False
            ComboBox_Strefa.Visible = False
            Wyczysc_Dane()
            Button_Zapisz.Enabled = False
        End If
    End Sub

    Private Sub RadioButton_Diety_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_Diety.CheckedChanged
        If RadioButton_Diety.Checked = True Then
            Label_Rok_Miesiac.Visible = False
            NumericUpDown_Rok.Visible = False
            ComboBox_Miesiac.Visible = False
            RB_Laczona.Enabled = False
            RB_Atrybut.Enabled = True
            ' Per diems repeat the allowance layout, including the pre-checked attribute option.
            RB_Atrybut.Checked = True
            Label_Strefa.Visible = False
            ComboBox_Strefa.Visible = False
            Wyczysc_Dane()
            Button_Zapisz.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' The zone change is the only import that reads the year and month controls and the combined
    ''' column option, so only it shows and enables them.
    ''' </summary>
    Private Sub RadioButton_ZmianaStrefyPracy_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_ZmianaStrefyPracy.CheckedChanged
        If RadioButton_ZmianaStrefyPracy.Checked = True Then
            Label_Rok_Miesiac.Visible = True
            NumericUpDown_Rok.Visible = True
            ComboBox_Miesiac.Visible = True
            ' The combined-column option is enabled here, but nothing checks it, so the user
            ' chooses how employees are matched.
            RB_Laczona.Enabled = True
            RB_Atrybut.Enabled = False
            RB_Atrybut.Checked = False
            Label_Strefa.Visible = False
            ComboBox_Strefa.Visible = False
            Wyczysc_Dane()
            Button_Zapisz.Enabled = False
        End If
    End Sub


    Private Sub JK_Import_DorreLor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' SS_Dolny is the bottom status strip, made visible when the form loads.
        SS_Dolny.Visible = True

        _Czy_Wersja_Demo = _Czy_Wersja_Demo

        JK_OPT_Wielofirmowosc(Me, True)

        ' The zone list shows DST_Nazwa but its value is DST_DstId. SelectedValue therefore gives
        ' a zone id rather than a name.
        ComboBox_Strefa.DataSource = Tabela_Select("DST_DstId, DST_Nazwa", "CDN.DefinicjeStref", "", "", False, 0)
        ComboBox_Strefa.DisplayMember = "DST_Nazwa"
        ComboBox_Strefa.ValueMember = "DST_DstId"

        ' Clearing both rows and designer columns leaves an empty grid, whose columns then come
        ' from whatever data is bound later.
        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()

        ' For example, a stored value of " Akronim " becomes "Akronim". The same trim and dot
        ' replacement applies to the three reads below.
        _Kolumna_Pracownika = Rejestr_Odczytaj("Nazwa kolumny (XLS) zawierająca informacje o pracowniku", False).ToString.Trim.Replace(".", "#")
        _Kolumna_Okres = Rejestr_Odczytaj("Nazwa kolumny (XLS) zawierająca informacje o okresie wypłaty", False).ToString.Trim.Replace(".", "#")

        _Kolumna_Lista = Rejestr_Odczytaj("Nazwa kolumny (XLS) zawierająca informacje o symbolu listy płac", False).ToString.Trim.Replace(".", "#")

        _Kolumna_ListaDodatkow = Rejestr_Odczytaj("Lista dodatków rozdzielona średnikiem (Premia;Delegacja;..)", False).ToString.Trim.Replace(".", "#")

        ' IIf evaluates both branches and returns Object, which converts to Boolean here. For
        ' example, "tak " gives True, and "Nie" or empty gives False.
        _Czy_Importowac_Zerowe_Dodatki = (IIf(Rejestr_Odczytaj("Czy importować zerowe dodatki (XLS) <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK", True, False))

        ' Upper-casing happens before trimming here, but for this comparison the result is the
        ' same as in the other reads.
        czy_dodatki_XLS = Rejestr_Odczytaj("Format pliku premii <CSV/XLS>", False).ToString.ToUpper.Trim = "XLS"

        _Importuj_Jako_Aktualizacja = (Rejestr_Odczytaj("Importuj premie jako aktualizację <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK")


        ' The flag is read regardless of the update setting; its label describes the dependency
        ' only in words.
        Importuj_Bez_Daty_Konca = (Rejestr_Odczytaj("Importuj dodatki bez daty zakończenia wypłacania (działa przy ustawionym Importuj premie jako aktualizację na TAK) <Tak/Nie>", False).ToString.Trim.ToUpper = "TAK")
        ' The all-files option starts disabled.
        CheckBox_All_Files.Enabled = False
    End Sub

    Private Sub Wyczysc_Dane()
        DataGridView1.DataSource = Nothing
    End Sub

    Dim OpenFileDialog1 As New OpenFileDialog

    Dim licznik As Integer = 0

End Class
