' Stand-in for JK_Bibliotekax_4.Form_Pusta, the maker's base window: the status strip with the
' company combo, and the options button that lists the registered parameters.
Public Class Form_Pusta
    Inherits Form

    Public SS_Dolny As New StatusStrip
    Public TSCB_Wielofirmowosc As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
    Public TSL_Status As New ToolStripStatusLabel
    Public TS_ProgressBar As New ToolStripProgressBar With {.Visible = False}
    Public WithEvents _Form_Opcje As New Button With {.Text = "...", .Size = New Size(22, 20)}

    Public Sub New()
        SS_Dolny.Items.AddRange(New ToolStripItem() {TSCB_Wielofirmowosc, TSL_Status, TS_ProgressBar})
        Controls.Add(SS_Dolny)
        Controls.Add(_Form_Opcje)
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        _Form_Opcje.BringToFront()
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>Makes the chosen company the current one.</summary>
    Protected Sub TSCB_Wielofirmowosc_SelectedIndexChanged(sender As Object, e As EventArgs)
        Ustaw_Firme(TSCB_Wielofirmowosc.Text)
    End Sub

    ''' <summary>The options window; after saving, Load runs again so the window reads the new values.</summary>
    Private Sub _Form_Opcje_Click(sender As Object, e As EventArgs) Handles _Form_Opcje.Click
        Using okno As New Form_Opcje
            If okno.ShowDialog(Me) = DialogResult.OK Then OnLoad(EventArgs.Empty)
        End Using
    End Sub
End Class

Public Class Form_Opcje
    Inherits Form

    ''' <summary>The control of each parameter, by its name.</summary>
    Public ReadOnly Pola As New Dictionary(Of String, Control)
    Public WithEvents Button_Zapisz As New Button With {.Text = "Zapisz", .Dock = DockStyle.Bottom}

    Public Sub New()
        Text = "Opcje"
        Size = New Size(900, 600)
        Dim tabela As New TableLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .ColumnCount = 2}
        For Each grupa In MyApp_Par_Dodatkowe.Lista.GroupBy(Function(p) p.Grupa)
            tabela.Controls.Add(New Label With {.Text = grupa.Key, .AutoSize = True, .Font = New Font(Font, FontStyle.Bold)})
            tabela.SetColumnSpan(tabela.Controls(tabela.Controls.Count - 1), 2)
            For Each parametr In grupa
                Dim pole As Control
                If parametr.Typ = JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox Then
                    Dim lista As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
                    lista.Items.AddRange(parametr.Elementy)
                    pole = lista
                Else
                    pole = New TextBox
                End If
                pole.Width = 300
                pole.Text = Rejestr_Odczytaj(parametr.Nazwa)
                Pola(parametr.Nazwa) = pole
                tabela.Controls.Add(New Label With {.Text = parametr.Nazwa, .AutoSize = True, .MaximumSize = New Size(500, 0)})
                tabela.Controls.Add(pole)
            Next
        Next
        Controls.Add(tabela)
        Controls.Add(Button_Zapisz)
    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        For Each pole In Pola
            Rejestr_Zapisz(pole.Key, pole.Value.Text, False)
        Next
        DialogResult = DialogResult.OK
    End Sub
End Class

Public Module Form_Pusta_Module
    Public Sub TSL_Status_Ustaw_IkoneTekst(okno As Form_Pusta, ikona As Image, tekst As String, _flaga1 As Boolean, _flaga2 As Boolean)
        okno.TSL_Status.Image = ikona
        okno.TSL_Status.Text = tekst
    End Sub
End Module
