Imports Npgsql

' Stand-in for the ERP's COM API: a plain replacement that lets the program's code run, over the
' same PostgreSQL database that stands in for the ERP's SQL Server. Only the members the program
' calls. A session keeps what the program changed and writes it on Save().
Namespace CDNBase

    Public Class Application
        ''' <summary>Logs into the company whose database the connection string names; throws when it cannot be reached.</summary>
        Public Function Login(polaczenie As String, moduly As String) As Login
            Using con As New NpgsqlConnection(polaczenie)
                con.Open()
            End Using
            Return New Login With {.Polaczenie = polaczenie}
        End Function
    End Class

    Public Class Login
        Friend Polaczenie As String

        Public Function CreateSession() As AdoSession
            Return New AdoSession With {.Polaczenie = Polaczenie}
        End Function
    End Class

    Public Class AdoSession
        Friend Polaczenie As String
        Friend ReadOnly Pracownicy As New List(Of CDNPrac.Pracownik)

        Public Function CreateObject(nazwa As String) As Object
            If nazwa = "CDN.Pracownicy" Then Return New CDNPrac.Pracownicy With {.Sesja = Me}
            Throw New ArgumentException("Nieznany obiekt: " & nazwa)
        End Function

        ''' <summary>Writes what the session changed, in one transaction.</summary>
        Public Sub Save()
            Using con As New NpgsqlConnection(Polaczenie)
                con.Open()
                Using tr = con.BeginTransaction
                    For Each pracownik In Pracownicy
                        pracownik.Zapisz(con)
                    Next
                    tr.Commit()
                End Using
            End Using
        End Sub

        Friend Function Polecenie(con As NpgsqlConnection, sql As String, ParamArray wartosci As Object()) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, con)
            For i = 0 To wartosci.Length - 1
                cmd.Parameters.AddWithValue("p" & i, wartosci(i))
            Next
            Return cmd
        End Function
    End Class
End Namespace

Namespace CDNPrac

    Public Class Pracownicy
        Friend Sesja As CDNBase.AdoSession

        ''' <summary>The employee of the filter "PRA_Kod = '…'"; an unknown code throws.</summary>
        Public Function Item(filtr As String) As Pracownik
            Dim m = Text.RegularExpressions.Regex.Match(filtr, "^\s*PRA_Kod\s*=\s*'(.*)'\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ArgumentException("Nieobsługiwany filtr: " & filtr)
            Using con As New NpgsqlConnection(Sesja.Polaczenie)
                con.Open()
                Dim id = Sesja.Polecenie(con, "SELECT PRA_PraId FROM cdn.Pracownicy WHERE PRA_Kod = @p0", m.Groups(1).Value.Replace("''", "'")).ExecuteScalar
                If id Is Nothing Then Throw New KeyNotFoundException("Brak pracownika o kodzie " & m.Groups(1).Value)
                Dim pracownik As New PracownikClass With {.ID = CInt(id), .Sesja = Sesja}
                Sesja.Pracownicy.Add(pracownik)
                Return pracownik
            End Using
        End Function
    End Class

    Public Class Pracownik
        Friend Sesja As CDNBase.AdoSession
        Private _CzasPracy As OP_KALBLib.CzasPracyClass
        Private _PracDiety As PracDiety

        Public Property ID As Integer

        Public ReadOnly Property CzasPracy As OP_KALBLib.CzasPracyClass
            Get
                If _CzasPracy Is Nothing Then _CzasPracy = New OP_KALBLib.CzasPracyClass
                Return _CzasPracy
            End Get
        End Property

        ''' <summary>The employee's diets, read from CDN.PracDiety when first asked for.</summary>
        Public ReadOnly Property PracDiety As PracDiety
            Get
                If _PracDiety Is Nothing Then
                    _PracDiety = New PracDiety
                    Using con As New NpgsqlConnection(Sesja.Polaczenie)
                        con.Open()
                        Using r = Sesja.Polecenie(con, "SELECT PDI_PdiId, PDI_Kraj, PDI_OkresOd, PDI_OkresDo, PDI_KwotaDiety FROM cdn.PracDiety WHERE PDI_PraId = @p0 ORDER BY PDI_PdiId", ID).ExecuteReader
                            While r.Read
                                _PracDiety.Lista.Add(New PracDietaClass With {.PdiId = r.GetInt32(0), .Kraj = r.GetString(1), .OkresOd = r.GetDateTime(2), .OkresDo = r.GetDateTime(3), .KwotaDiety = r.GetDouble(4)})
                            End While
                        End Using
                    End Using
                End If
                Return _PracDiety
            End Get
        End Property

        Friend Sub Zapisz(con As NpgsqlConnection)
            If _PracDiety IsNot Nothing Then
                For Each dieta In _PracDiety.Lista
                    If dieta.PdiId = 0 Then
                        dieta.PdiId = CInt(Sesja.Polecenie(con, "INSERT INTO cdn.PracDiety (PDI_PraId, PDI_Kraj, PDI_OkresOd, PDI_OkresDo, PDI_KwotaDiety) VALUES (@p0, @p1, @p2, @p3, @p4) RETURNING PDI_PdiId", ID, dieta.Kraj, dieta.OkresOd, dieta.OkresDo, dieta.KwotaDiety).ExecuteScalar)
                    Else
                        Sesja.Polecenie(con, "UPDATE cdn.PracDiety SET PDI_Kraj = @p1, PDI_OkresOd = @p2, PDI_OkresDo = @p3, PDI_KwotaDiety = @p4 WHERE PDI_PdiId = @p0", dieta.PdiId, dieta.Kraj, dieta.OkresOd, dieta.OkresDo, dieta.KwotaDiety).ExecuteNonQuery()
                    End If
                Next
            End If
            If _CzasPracy IsNot Nothing Then
                For Each z In _CzasPracy.Zestawienia.Lista
                    Sesja.Polecenie(con, "INSERT INTO cdn.Stub_Zestawienia (ZES_PraId, ZES_OkresOd, ZES_OkresDo, ZES_Ilosc, ZES_Czas, ZES_CzasNoc, ZES_CzasSW, ZES_CzasWolne, ZES_Nadgodziny50, ZES_Nadgodziny100) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                                    ID, z.Okres.Od, z.Okres.Do, z.Ilosc, z.Czas, z.CzasNoc, z.CzasSW, z.CzasWolne, z.Nadgodziny50, z.Nadgodziny100).ExecuteNonQuery()
                Next
                _CzasPracy.Zestawienia.Lista.Clear()
            End If
        End Sub
    End Class

    Public Class PracownikClass
        Inherits Pracownik
    End Class

    Public Class PracDiety
        Friend ReadOnly Lista As New List(Of PracDieta)

        ''' <summary>The diet of the filter "pdi_pdiid = n".</summary>
        Public Function Item(filtr As String) As PracDieta
            Dim id As Integer = CInt(Text.RegularExpressions.Regex.Match(filtr, "pdi_pdiid\s*=\s*(\d+)", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value)
            Return Lista.First(Function(d) d.PdiId = id)
        End Function

        Public Function AddNew() As PracDieta
            Dim dieta As New PracDietaClass
            Lista.Add(dieta)
            Return dieta
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property
    End Class

    Public Class PracDieta
        Friend PdiId As Integer
        Public Property Kraj As String = ""
        Public Property OkresOd As Date
        Public Property OkresDo As Date
        Public Property KwotaDiety As Double
    End Class

    Public Class PracDietaClass
        Inherits PracDieta
    End Class
End Namespace

Namespace OP_KALBLib

    Public Class CzasPracyClass
        Public ReadOnly Property Zestawienia As New ZestawieniaCzasuPracy
    End Class

    Public Class ZestawieniaCzasuPracy
        Friend ReadOnly Lista As New List(Of ZestCzasuPracy)

        Public Function AddNew() As ZestCzasuPracy
            Dim zestawienie As New ZestCzasuPracy
            Lista.Add(zestawienie)
            Return zestawienie
        End Function
    End Class

    Public Class ZestCzasuPracy
        Public ReadOnly Property Okres As New Okres
        Public Property Ilosc As Integer
        Public Property Czas As String
        Public Property CzasNoc As String
        Public Property CzasSW As String
        Public Property CzasWolne As String
        Public Property Nadgodziny50 As String
        Public Property Nadgodziny100 As String
    End Class

    Public Class Okres
        Public Property Od As Date
        Public Property [Do] As Date
    End Class
End Namespace

Namespace OP_KALB2Lib
    Public Class KlasaAtrybutowClass
    End Class
End Namespace
