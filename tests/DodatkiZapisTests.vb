Imports JK_Bibliotekax_4

Public Class DodatkiZapisTests
    Inherits Test_Okna

    ''' <summary>
    ''' One line per history entry in id order: employee, payment type, payment period, validity
    ''' range, amount, and list id or '-' when no payroll list is linked.
    ''' </summary>
    Private Shared Function Historia() As String
        Return "" & Sql("cdn_test1", "SELECT string_agg(DOD_PraId || ' ' || DOD_Nazwa || ' ' || to_char(DOH_OkresOd, 'YYYY-MM-DD') || '..' || to_char(DOH_OkresDo, 'YYYY-MM-DD') || ' ' || to_char(DOH_WaznyOd, 'YYYY-MM-DD') || '..' || to_char(DOH_WaznyDo, 'YYYY-MM-DD') || ' ' || DOH_Wartosc1 || ' ' || coalesce(DOH_ListaPlacSymbol::text, '-'), '|' ORDER BY DOH_DohId) FROM cdn.Dodatki JOIN cdn.DodatkiHist ON DOD_DodId = DOH_DodId")
    End Function

    ''' <summary>
    ''' Builds a premie sheet with one known and one unknown employee. Only the period and the
    ''' Premia amount vary per call.
    ''' </summary>
    Private Shared Function Premie(okres As Object, premia As Object) As String
        Return Nowy_Skoroszyt(Arkusz("premie", W("Akronim", "Okres", "Premia", "Delegacja", "PZU", "Lista"), W("Kowalski Jan", okres, premia, 0, 5, "LP/1"), W("Nikt", okres, 1, 1, 1, "LP/1")))
    End Function

    <Fact>
    Public Sub Xls_allowances_by_attribute_as_updates_open_ended()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan")
        Sql("cdn_test1", "INSERT INTO cdn.TypWyplata (TWP_Nazwa) VALUES ('Premia'), ('Delegacja')")
        ' Defines payroll list LP/1; its returned id is expected in both history entries.
        Dim lista = Sql("cdn_test1", "INSERT INTO cdn.DokDefinicje (DDf_Klasa, DDf_Symbol) VALUES (600, 'LP/1') RETURNING DDf_DDfID")
        Sql("cdn_test1", "INSERT INTO cdn.OAtrybutyKlasy (ATK_Nazwa) VALUES ('Nazwisko_Imie'); INSERT INTO cdn.OAtrybuty (OAT_AtkId, OAT_PrcId) VALUES (1, @p0); INSERT INTO cdn.OAtrybutyHist (ATH_OatId, ATH_Wartosc) VALUES (1, 'Kowalski Jan')", kow)
        JK_Rejestry.Rejestr_Zapisz("Czy plik premii zawiera symbol listy płac <Tak/Nie>", "Tak")
        Otworz()
        Wczytaj(Okno.RadioButton_Dodatki, Premie("03-2026", 100))
        Assert.True(Okno.RB_Atrybut.Checked)
        Zapisz()
        ' KOW's row imports but reports that no PZU payment type exists. The Nikt row is skipped
        ' as an unknown employee.
        Assert.Equal({vbCrLf & "brak dodatku : PZU", "pominięto!" & vbCrLf & "brak pracownika"}, Kolumna(Okno.dt, "status"))
        Wczytaj(Okno.RadioButton_Dodatki, Premie(New Date(2026, 4, 1), 120.5))
        Zapisz()
        ' The text "03-2026" and the date 2026-04-01 both become whole-month validity ranges. The
        ' payment period starts at 1900-01-01 for the first entry and at its own month for the
        ' second.
        Assert.Equal(kow & " Premia 1900-01-01..2999-12-31 2026-03-01..2026-03-31 100.00 " & lista & "|" &
                     kow & " Premia 2026-04-01..2999-12-31 2026-04-01..2026-04-30 120.50 " & lista, Historia)
        Assert.Equal(1L, Sql("cdn_test1", "SELECT count(*) FROM cdn.Dodatki"))
    End Sub

    <Fact>
    Public Sub Updates_with_an_end_date_close_the_previous_entry()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan")
        Sql("cdn_test1", "INSERT INTO cdn.TypWyplata (TWP_Nazwa) VALUES ('Premia')")
        JK_Rejestry.Rejestr_Zapisz("Importuj dodatki bez daty zakończenia wypłacania (działa przy ustawionym Importuj premie jako aktualizację na TAK) <Tak/Nie>", "Nie")
        Otworz()
        Okno.RadioButton_Dodatki.Checked = True
        Okno.RB_Nazwisko.Checked = True
        Wczytaj(Okno.RadioButton_Dodatki, Premie("03-2026", 100))
        Zapisz()
        Wczytaj(Okno.RadioButton_Dodatki, Premie("05-2026", 200))
        Zapisz()
        Assert.Equal(kow & " Premia 1900-01-01..2026-04-30 2026-03-01..2026-03-31 100.00 -|" &
                     kow & " Premia 2026-05-01..2999-12-31 2026-05-01..2026-05-31 200.00 -", Historia)
    End Sub

    <Fact>
    Public Sub Csv_allowances_not_as_updates_once_a_month_with_zero_amounts_as_set()
        Dim kow = Pracownik("KOW", "Kowalski", "Jan")
        Sql("cdn_test1", "INSERT INTO cdn.TypWyplata (TWP_Nazwa) VALUES ('Nagroda sprint 1'), ('Nagroda sprint 2')")
        JK_Rejestry.Rejestr_Zapisz("Format pliku premii <CSV/XLS>", "CSV")
        JK_Rejestry.Rejestr_Zapisz("Ilość dodatków (1-8)", "2")
        JK_Rejestry.Rejestr_Zapisz("Importuj premie jako aktualizację <Tak/Nie>", "Nie")
        Otworz()
        Okno.RadioButton_Dodatki.Checked = True
        Okno.RB_Akronim.Checked = True
        Dim plik = Nowy_Plik(".csv", "KOW;100,5;0;01.03.2026")
        Wczytaj(Okno.RadioButton_Dodatki, plik)
        Zapisz()
        Assert.Equal({"zaimportowano"}, Kolumna(Okno.dt, "status"))
        Assert.Equal(kow & " Nagroda sprint 1 1900-01-01..2999-12-31 2026-03-01..2026-03-31 100.50 -", Historia)

        ' Otworz is called again so the reopened window picks up the changed setting before the
        ' same file is read.
        JK_Rejestry.Rejestr_Zapisz("Czy importować zerowe dodatki (XLS) <Tak/Nie>", "Tak")
        Otworz()
        Okno.RadioButton_Dodatki.Checked = True
        Okno.RB_Akronim.Checked = True
        Wczytaj(Okno.RadioButton_Dodatki, plik)
        Zapisz()
        Assert.Equal({vbCrLf & "isnieje premia : Nagroda sprint 1" & vbCrLf & "w tym okresie"}, Kolumna(Okno.dt, "status"))
        Assert.Equal(kow & " Nagroda sprint 2 1900-01-01..2999-12-31 2026-03-01..2026-03-31 0.00 -", Historia.Split("|"c)(1))
    End Sub
End Class
