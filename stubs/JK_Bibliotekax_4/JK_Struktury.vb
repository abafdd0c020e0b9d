' Stand-in for JK_Bibliotekax_4.JK_Struktury of the maker's library: the program's extra
' parameters, registered with AddNew and listed by the options window of Form_Pusta.
Public Module JK_Struktury

    Public MyApp_Par_Dodatkowe As New MyApp_Par_Dodatkowe_Class

    Public Class MyApp_Par_Dodatkowe_Class

        Public ReadOnly Lista As New List(Of Par_Dodatkowy)

        Public Class Par_Dodatkowy

            Public Enum MyApp_Par_Dodatkowe_Enum_Typ_Elementow
                TextBox
                ComboBox
            End Enum

            Public Nazwa As String
            Public Wartosc_Domyslna As String
            Public Grupa As String
            Public Typ As MyApp_Par_Dodatkowe_Enum_Typ_Elementow
            Public Elementy As String()
        End Class

        ''' <summary>Registers a parameter; a name registered again replaces the earlier entry.</summary>
        Public Sub AddNew(_flaga As Boolean, nazwa As String, wartosc_domyslna As String, Optional grupa As String = "Ogólne", Optional typ As Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow = Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.TextBox, Optional elementy As String() = Nothing)
            Lista.RemoveAll(Function(p) p.Nazwa = nazwa)
            Lista.Add(New Par_Dodatkowy With {.Nazwa = nazwa, .Wartosc_Domyslna = wartosc_domyslna, .Grupa = grupa, .Typ = typ, .Elementy = elementy})
        End Sub

        Public Function Znajdz(nazwa As String) As Par_Dodatkowy
            Return Lista.Find(Function(p) p.Nazwa = nazwa)
        End Function
    End Class
End Module
