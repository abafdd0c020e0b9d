Imports Microsoft.Win32

' Stand-in for the maker's library JK_Bibliotekax_4: the program's settings (kept in the
' registry under HKCU; Mono keeps it in ~/.mono/registry), the licence answer, the log and the
' small helpers the program calls.
Public Module JK_Rejestry

    Private Const Klucz_Ustawien As String = "Software\JK_Bibliotekax_4"

    ''' <summary>The saved value, else the registered default, else "".</summary>
    Public Function Rejestr_Odczytaj(nazwa As String, Optional _flaga As Boolean = False) As String
        Using klucz As RegistryKey = Registry.CurrentUser.CreateSubKey(Klucz_Ustawien)
            Dim wartosc As Object = klucz.GetValue(nazwa)
            If wartosc IsNot Nothing Then Return wartosc.ToString
        End Using
        Dim parametr = MyApp_Par_Dodatkowe.Znajdz(nazwa)
        Return If(parametr Is Nothing, "", parametr.Wartosc_Domyslna)
    End Function

    Public Function Rejestr_Odczytaj_DopiszJakNieMa(nazwa As String, wartosc_domyslna As String) As String
        Using klucz As RegistryKey = Registry.CurrentUser.CreateSubKey(Klucz_Ustawien)
            If klucz.GetValue(nazwa) Is Nothing Then klucz.SetValue(nazwa, wartosc_domyslna)
            Return klucz.GetValue(nazwa).ToString
        End Using
    End Function

    Public Sub Rejestr_Zapisz(nazwa As String, wartosc As String, Optional _flaga As Boolean = False)
        Using klucz As RegistryKey = Registry.CurrentUser.CreateSubKey(Klucz_Ustawien)
            klucz.SetValue(nazwa, wartosc)
        End Using
    End Sub
End Module

' Stand-in for the licence check. The licence server is stood in by one that always refuses,
' so the program runs as the demo; nothing here sets this False.
Public Module Module_JK_Licencja
    Public _Czy_Wersja_Demo As Boolean = True
End Module

Public Module JK_Module1
    Public Sub oo()
        Application.DoEvents()
    End Sub
End Module

Public Module JK_Reduktor_Pamieci
    Public Sub JK_Redukuj_Pamiec()
        GC.Collect()
    End Sub
End Module

Public Module Module_LOG
    ''' <summary>Appends a line to the log in the folder saved under the named parameter, else in the temp folder.</summary>
    Public Sub LOG_Zapisz_do_LOGu(tekst As String, _opis As String, parametr_sciezki As String)
        Dim folder As String = Rejestr_Odczytaj(parametr_sciezki).Trim
        If folder = "" OrElse Not IO.Directory.Exists(folder) Then folder = IO.Path.GetTempPath
        IO.File.AppendAllText(IO.Path.Combine(folder, "JK_LOG.txt"), Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & tekst & Environment.NewLine)
    End Sub
End Module

Public Module Module_JK_Funkcje

    Private ReadOnly Formaty_Daty As String() = {"dd.MM.yyyy", "yyyy-MM-dd", "dd.MM.yyyy HH:mm:ss", "yyyy-MM-dd HH:mm:ss", "dd-MM-yyyy", "yyyy.MM.dd"}

    ''' <summary>A date from text in the given format, else in the usual forms; Nothing when it is not a date.</summary>
    Public Function JK_Data_Parse(tekst As String, format As String) As Date?
        Dim wynik As Date
        tekst = ("" & tekst).Trim
        If format <> "" AndAlso Date.TryParseExact(tekst, format, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, wynik) Then Return wynik
        If Date.TryParseExact(tekst, Formaty_Daty, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, wynik) Then Return wynik
        If Date.TryParse(tekst, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, wynik) Then Return wynik
        Return Nothing
    End Function

    ''' <summary>Hours as a number ("7,5" or "7.5") written as HH:mm ("07:30").</summary>
    Public Function Liczba_Godzin_na_HH_mm(liczba As String) As String
        Dim godziny As Double = 0
        Double.TryParse(("" & liczba).Trim.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, godziny)
        Dim minuty As Integer = CInt(Math.Round(godziny * 60))
        Return Format(minuty \ 60, "00") & ":" & Format(minuty Mod 60, "00")
    End Function

    Public Sub JK_Powiedz(czy_czekaj As Boolean)
        Cursor.Current = If(czy_czekaj, Cursors.WaitCursor, Cursors.Default)
    End Sub
End Module
