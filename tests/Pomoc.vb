Imports System.IO
Imports System.Reflection
Imports JK_Bibliotekax_4
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts with fresh test databases (stubs/cdn.sql loaded again), no saved settings and
''' the licence check as the program has it; it closes every window it opened.
''' </summary>
Public MustInherit Class Test_Okna
    Implements IDisposable

    ''' <summary>
    ''' The two test databases. The constructor reloads both from stubs/cdn.sql before every test,
    ''' and the tests reach the second one by switching company in the window to Test2.
    ''' </summary>
    Protected Shared ReadOnly Bazy As String() = {"cdn_test1", "cdn_test2"}
    ''' <summary>
    ''' Set only by Otworz. Wczytaj, Pole and Zapisz all act on it, so each test must call Otworz
    ''' before any of them.
    ''' </summary>
    Protected Okno As JK_Import_DorreLor.JK_Import_DorreLor

    ''' <summary>
    ''' xUnit makes a new instance for each test, so this runs before every test and Dispose runs
    ''' after it.
    ''' </summary>
    Public Sub New()
        Dim katalog = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        ' Walks up from the output folder one parent at a time until it finds a folder with
        ' stubs/cdn.sql, so the tests find the script from any build directory. If no ancestor has
        ' it, Parent becomes Nothing and the loop throws.
        Do Until File.Exists(Path.Combine(katalog.FullName, "stubs", "cdn.sql"))
            katalog = katalog.Parent
        Loop
        For Each baza In Bazy
            ' The whole script goes to each database as one command through Sql. It loads the same
            ' zones, absence types and companies into both, and the tests build on that.
            Sql(baza, File.ReadAllText(Path.Combine(katalog.FullName, "stubs", "cdn.sql")))
        Next
        ' The False argument means a missing key raises no error. Removing the key makes every
        ' setting read through JK_Rejestry start from its default, which is why tests that need a
        ' setting write it before Otworz.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\JK_Bibliotekax_4", False)
        Module_JK_Tabele.Polaczenie = ""
        ' The tests read this field to see the last error message. Clearing it stops a message
        ' from an earlier test from passing an assertion.
        Module_Komunikat._Bledy_Ostatni_Komunikat = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList takes a copy first, because closing a form removes it from OpenForms while the
        ' loop is still running.
        For Each f In Application.OpenForms.Cast(Of Form).ToList
            f.Close()
        Next
        ' Puts the licence flag back after any Zapisz turned it off, so the next test again meets
        ' the refusal the demo check gives.
        Module_JK_Licencja._Czy_Wersja_Demo = True
    End Sub

    Protected Shared Function Sql(baza As String, tekst As String, ParamArray wartosci As Object()) As Object
        Using con As New NpgsqlConnection("Host=localhost;Username=cdn;Password=cdn;Database=" & baza), cmd As New NpgsqlCommand(tekst, con)
            For i = 0 To wartosci.Length - 1
                cmd.Parameters.AddWithValue("p" & i, wartosci(i))
            Next
            con.Open()
            Return cmd.ExecuteScalar
        End Using
    End Function

    ''' <summary>An employee in CDN.Pracownicy, CDN.Pracidx and CDN.PracEtaty; gives PRA_PraId.</summary>
    Protected Shared Function Pracownik(kod As String, nazwisko As String, imie As String, Optional baza As String = "cdn_test1") As Integer
        ' RETURNING gives the new PRA_PraId. It becomes the key of the other two rows and the
        ' number that the saved hours, absences and rates are checked against.
        Dim id As Integer = CInt(Sql(baza, "INSERT INTO cdn.Pracownicy (PRA_Kod) VALUES (@p0) RETURNING PRA_PraId", kod))
        ' Has no column list, so the four values fill the table's columns in their declared order.
        Sql(baza, "INSERT INTO cdn.Pracidx VALUES (@p0, @p1, @p2, @p3)", id, kod, nazwisko, imie)
        Sql(baza, "INSERT INTO cdn.PracEtaty (PRE_PraId, PRE_Kod, PRE_Nazwisko, PRE_Imie1, PRE_DataUr) VALUES (@p0, @p1, @p2, @p3, '1980-05-17')", id, kod, nazwisko, imie)
        Return id
    End Function

    ''' <summary>The window as the program starts it.</summary>
    Protected Function Otworz() As JK_Import_DorreLor.JK_Import_DorreLor
        Okno = New JK_Import_DorreLor.JK_Import_DorreLor
        Okno.Show()
        ' Handles pending window messages so that whatever the window queued when it was shown is
        ' done before the test looks at it.
        Application.DoEvents()
        Return Okno
    End Function

    ''' <summary>Chooses the import type and the file, and loads it as "Wskaż plik" does.</summary>
    Protected Function Wczytaj(rodzaj As RadioButton, plik As String) As DataTable
        ' Checking the radio button runs the window's own switch handling, which clears the grid
        ' and disables saving.
        rodzaj.Checked = True
        Dim dialog = CType(Pole("OpenFileDialog1"), OpenFileDialog)
        dialog.FileName = plik
        ' The private Importuj_Dane is called with True through reflection, so no dialog is shown.
        ' It reads the FileName set above, and an empty name gives the "no file chosen" label.
        GetType(JK_Import_DorreLor.JK_Import_DorreLor).GetMethod("Importuj_Dane", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Okno, New Object() {True})
        ' The same table later gets its status column when Zapisz runs, which is why tests read
        ' Okno.dt after saving.
        Return Okno.dt
    End Function

    Protected Function Pole(nazwa As String) As Object
        Return GetType(JK_Import_DorreLor.JK_Import_DorreLor).GetField(nazwa, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Okno)
    End Function

    ''' <summary>"Rozpocznij import" behind the licence check, as a test's own line allows.</summary>
    Protected Sub Zapisz()
        Module_JK_Licencja._Czy_Wersja_Demo = False
        Okno.Button_Zapisz.PerformClick()
    End Sub

    Protected Shared Function Nowy_Plik(rozszerzenie As String, ParamArray wiersze As String()) As String
        ' A GUID name in the temp folder keeps files from different tests apart. The files are
        ' left in place.
        Dim sciezka = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & rozszerzenie)
        File.WriteAllLines(sciezka, wiersze)
        Return sciezka
    End Function

    Protected Shared Function Kolumna(dt As DataTable, nazwa As String) As String()
        ' Each cell is turned into text with ToString, so DBNull gives "" and dates and numbers
        ' come out as the window's table formats them.
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) r(nazwa).ToString).ToArray
    End Function
End Class
