' Stand-in for the maker's library JK_Bibliotekax_4: the login into the ERP through its COM API
' (itself stood in by stubs/CDN).
Public Module JK_Module_Optima

    Public JK_OPT_Login As CDNBase.Login
    Public JK_OPT_Sesja As CDNBase.AdoSession

    ''' <summary>Logs into the company chosen in the combo; a failure shows its message and gives False.</summary>
    Public Function JK_CDN_Logowanie_OPT(moduly As String, combo_firm As ToolStripComboBox, aplikacja As CDNBase.Application, ByRef login As CDNBase.Login, _flaga1 As Boolean, _wlasciciel As Object, _flaga2 As Boolean) As Boolean
        Try
            Dim firma = Firmy.Find(Function(c) c.Name = combo_firm.Text)
            login = aplikacja.Login(If(firma Is Nothing, "", firma.ConnectionString), moduly)
            Return True
        Catch ex As Exception
            JK_Komunikat(JK_Funkcje_Graficzne._Tlo.Czerwony, JK_Funkcje_Graficzne._Ikona.Blad, "Logowanie", "||Nie udało się zalogować do firmy " & combo_firm.Text & ": " & ex.Message, "")
            Return False
        End Try
    End Function
End Module
