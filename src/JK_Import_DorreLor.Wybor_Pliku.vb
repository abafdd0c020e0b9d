' Lets the user pick one import file or a whole folder of spreadsheets, and hands each chosen path
' to Importuj_Dane through OpenFileDialog1.FileName. In folder mode the chosen folder is saved
' under the "Folder plików" registry key. The spreadsheets are imported one after another, with
' True passed only for the first, and oo() runs once after the loop. In single-file mode the
' checked radio button picks the dialog filter, and Importuj_Dane(True) runs once when the dialog
' returns OK.
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports System.IO.Path
Imports JK_Bibliotekax_4.JK_Rejestry

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class JK_Import_DorreLor
    Inherits JK_Bibliotekax_4.Form_Pusta


    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button_Plik As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_Ostatnio As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Akronim As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Nazwisko As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Stawki As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Zestawienia As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Imie As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Kadromierz As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_Nieobecnosci_Roger As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_CzasPracy_ROGER As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_CzasPracy_Monday As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RadioButton_CzasPracy_XLS As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_ZmianaStrefyPracy As RadioButton

    ''' <summary>
    ''' CheckBox_All_Files decides between folder mode and single-file mode; Label4 shows the chosen
    ''' folder or file in both.
    ''' </summary>
    Private Sub Button_Plik_Click(sender As Object, e As EventArgs) Handles Button_Plik.Click



        If CheckBox_All_Files.Checked Then
            Dim S_FolderDialog As New FolderBrowserDialog
            ' Opens in the last saved folder, with the Desktop as the default value when nothing
            ' is stored yet.
            S_FolderDialog.SelectedPath = Rejestr_Odczytaj_DopiszJakNieMa("Folder plików", My.Computer.FileSystem.SpecialDirectories.Desktop)
            If S_FolderDialog.ShowDialog = DialogResult.OK Then
                Label4.Text = S_FolderDialog.SelectedPath
                ' Saved before any file is imported, so the next run starts in this folder even if
                ' an import later fails.
                Rejestr_Zapisz("Folder plików", S_FolderDialog.SelectedPath, False)
                Dim licznik As Integer = 0
                ' The trailing "?" wildcard matches zero or one character, so both .xls and
                ' four-letter extensions such as .xlsx are picked up. Only the top level of the
                ' folder is searched, not subfolders.
                Dim Lista_plikow As String() = System.IO.Directory.GetFiles((S_FolderDialog.SelectedPath), "*.xls?")
                Dim split_sciezki() As String
                For Each Sciezka As String In Lista_plikow
                    split_sciezki = Sciezka.Split("\"c)
                    ' Names beginning with "~$" are Office lock files that sit beside open
                    ' workbooks; they are skipped and not counted.
                    If split_sciezki(split_sciezki.Length - 1).StartsWith("~$") Then

                    Else
                        ' The path reaches Importuj_Dane through OpenFileDialog1.FileName, the
                        ' same way as in the single-file branch, so it must be set before each
                        ' call.
                        OpenFileDialog1.FileName = Sciezka
                        ' licznik = 0 is a comparison here, not an assignment, so only the first
                        ' imported file gets True. For example, with a.xls, ~$a.xls and b.xlsx,
                        ' the calls get True and then False.
                        Importuj_Dane(licznik = 0)
                        licznik += 1
                    End If
                Next
                ' Runs even when the folder held no matching files.
                oo()
            End If

        Else

            ' Only the Dodatki CSV case and the final Else offer CSV; every other branch offers
            ' .xls/.xlsx. The FileName set alongside becomes the dialog's initial wildcard.
            If RadioButton_Dodatki.Checked Then
                ' czy_dodatki_XLS switches the Dodatki import between Excel and CSV input.
                If czy_dodatki_XLS Then
                    OpenFileDialog1.Filter = "Excel 97-2003|*.xls|Excel 2007|*.xlsx"
                    OpenFileDialog1.FileName = "*.xls"
                Else
                    OpenFileDialog1.Filter = "Plik CSV|*.csv"
                    OpenFileDialog1.FileName = "*.csv"
                End If
            ElseIf RadioButton_Diety.Checked Then
                OpenFileDialog1.Filter = "Excel 97-2003|*.xls|Excel 2007|*.xlsx"
                OpenFileDialog1.FileName = "*.xls"
            ElseIf RadioButton_Zestawienia.Checked Then
                OpenFileDialog1.Filter = "Excel 97-2003|*.xls|Excel 2007|*.xlsx"
                OpenFileDialog1.FileName = "*.xls"
            ElseIf RadioButton_CzasPracy_XLS.Checked Then
                OpenFileDialog1.Filter = "Excel 97-2003|*.xls|Excel 2007|*.xlsx"
                OpenFileDialog1.FileName = "*.xls"
            ElseIf RadioButton_Kadromierz.Checked Then
                OpenFileDialog1.Filter = "Excel 97-2003|*.xls|Excel 2007|*.xlsx"
                OpenFileDialog1.FileName = "*.xls"
            ElseIf RadioButton_Nieobecnosci_Roger.Checked Or RadioButton_CzasPracy_ROGER.Checked Then
                OpenFileDialog1.Filter = "Excel 97-2003|*.xls|Excel 2007|*.xlsx"
                OpenFileDialog1.FileName = "*.xls"
            ElseIf RadioButton_CzasPracy_Monday.Checked Then
                OpenFileDialog1.Filter = "Excel 97-2003|*.xls|Excel 2007|*.xlsx"
                OpenFileDialog1.FileName = "*.xls"
            ElseIf RadioButton_ZmianaStrefyPracy.Checked Then
                OpenFileDialog1.Filter = "Excel 97-2003|*.xls|Excel 2007|*.xlsx"
                OpenFileDialog1.FileName = "*.xls"
            Else
                OpenFileDialog1.Filter = "Plik CSV|*.csv"
                OpenFileDialog1.FileName = "*.csv"
            End If
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                Label4.Text = OpenFileDialog1.FileName
                ' A single chosen file always counts as the first file, so it gets True, and oo()
                ' is not called on this path.
                Importuj_Dane(True)
            End If
        End If


    End Sub

End Class
