' Stand-in for the maker's library JK_Bibliotekax_4: messages to the user and the status window.
Public Class JK_Funkcje_Graficzne

    Public Enum _Tlo
        Informacja
        Zielony
        Czerwony
    End Enum

    Public Enum _Ikona
        Informacja
        Ok
        Blad
    End Enum

    Public Enum _Button_Ikona
        Brak
        OK
    End Enum
End Class

Public Module Module_Komunikat

    ''' <summary>The text of the last message shown.</summary>
    Public _Bledy_Ostatni_Komunikat As String = ""

    ''' <summary>Shows the message in a window of its own; "||" marks the start of the body.</summary>
    Public Function JK_Komunikat(tlo As JK_Funkcje_Graficzne._Tlo, ikona As JK_Funkcje_Graficzne._Ikona, tytul As String, tekst As String, szczegoly As String,
                                 Optional przycisk1 As JK_Funkcje_Graficzne._Button_Ikona = JK_Funkcje_Graficzne._Button_Ikona.OK, Optional tekst_przycisku1 As String = "",
                                 Optional przycisk2 As JK_Funkcje_Graficzne._Button_Ikona = JK_Funkcje_Graficzne._Button_Ikona.Brak, Optional _flaga As Boolean = False,
                                 Optional _czas As Integer = -1, Optional wynik As DialogResult = DialogResult.OK, Optional _szerokosc As Integer = -1,
                                 Optional tekst_przycisku2 As String = "", Optional przycisk3 As JK_Funkcje_Graficzne._Button_Ikona = JK_Funkcje_Graficzne._Button_Ikona.Brak,
                                 Optional _wlasciciel As Object = Nothing) As DialogResult
        _Bledy_Ostatni_Komunikat = If(tekst.StartsWith("||"), tekst.Substring(2), tekst)
        Dim okno As New Form With {.Text = If(tytul = "", "Komunikat", tytul), .Size = New Size(420, 160), .StartPosition = FormStartPosition.CenterScreen,
                                   .BackColor = If(tlo = JK_Funkcje_Graficzne._Tlo.Czerwony, Color.MistyRose, If(tlo = JK_Funkcje_Graficzne._Tlo.Zielony, Color.Honeydew, Color.AliceBlue))}
        okno.Controls.Add(New Label With {.Text = _Bledy_Ostatni_Komunikat & If(szczegoly = "", "", vbCrLf & szczegoly), .Dock = DockStyle.Fill, .Padding = New Padding(10)})
        okno.Show()
        Return wynik
    End Function
End Module

Public Module Module_Form_Status

    ''' <summary>The status window, made by the first line added.</summary>
    Public Okno_Statusu As Form
    Public Lista_Statusu As RichTextBox

    ''' <summary>Adds a line to the status window: "#C" red, "#P" orange, "#Z" green.</summary>
    Public Sub Form_Status_Dodaj_Opis(tekst As String, _flaga1 As Boolean, _opis As String, _flaga2 As Boolean, _flaga3 As Boolean)
        If Okno_Statusu Is Nothing OrElse Okno_Statusu.IsDisposed Then
            Okno_Statusu = New Form With {.Text = "Status", .Size = New Size(600, 400)}
            Lista_Statusu = New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}
            Okno_Statusu.Controls.Add(Lista_Statusu)
            Okno_Statusu.Show()
        End If
        Dim kolor As Color = Color.Black
        Select Case Left(tekst, 2)
            Case "#C" : kolor = Color.Red
            Case "#P" : kolor = Color.DarkOrange
            Case "#Z" : kolor = Color.Green
        End Select
        If kolor <> Color.Black Then tekst = tekst.Substring(2)
        Lista_Statusu.SelectionStart = Lista_Statusu.TextLength
        Lista_Statusu.SelectionColor = kolor
        Lista_Statusu.AppendText(tekst & vbLf)
    End Sub

    Public Sub Form_Status_Dodaj_Opis_Debug(tekst As String, _flaga1 As Boolean, _opis As String, _flaga2 As Boolean)
        Trace.WriteLine(tekst)
    End Sub
End Module
