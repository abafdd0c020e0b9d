Partial Class JK_Import_DorreLor
    Inherits JK_Bibliotekax_4.Form_Pusta

    'UWAGA: następująca procedura jest wymagana przez Projektanta formularzy systemu Windows
    'Możesz to modyfikować, używając Projektanta formularzy systemu Windows.  
    'Nie należy modyfikować za pomocą edytora kodu.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JK_Import_DorreLor))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Button_Zapisz = New System.Windows.Forms.Button()
        Me.Button_Plik = New System.Windows.Forms.Button()
        Me.RadioButton_Czas = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Nieobecnosci = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Dodatki = New System.Windows.Forms.RadioButton()
        Me.Label_Strefa = New System.Windows.Forms.Label()
        Me.ComboBox_Strefa = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_Ostatnio = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RadioButton_Diety = New System.Windows.Forms.RadioButton()
        Me.NumericUpDown_Rok = New System.Windows.Forms.NumericUpDown()
        Me.Label_Rok_Miesiac = New System.Windows.Forms.Label()
        Me.ComboBox_Miesiac = New System.Windows.Forms.ComboBox()
        Me.RadioButton_ZmianaStrefyPracy = New System.Windows.Forms.RadioButton()
        Me.RadioButton_CzasPracy_XLS = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CheckBox_All_Files = New System.Windows.Forms.CheckBox()
        Me.RadioButton_CzasPracy_Monday = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Nieobecnosci_Roger = New System.Windows.Forms.RadioButton()
        Me.RadioButton_CzasPracy_ROGER = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Kadromierz = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Zestawienia = New System.Windows.Forms.RadioButton()
        Me.RadioButton_Stawki = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RB_Laczona = New System.Windows.Forms.RadioButton()
        Me.RB_Atrybut = New System.Windows.Forms.RadioButton()
        Me.RB_Imie = New System.Windows.Forms.RadioButton()
        Me.RB_Akronim = New System.Windows.Forms.RadioButton()
        Me.RB_Nazwisko = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.NumericUpDown_Rok, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Form_Opcje
        '
        Me._Form_Opcje.Location = New System.Drawing.Point(22, 22)
        '
        'Button_Zapisz
        '
        Me.Button_Zapisz.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Zapisz.BackgroundImage = CType(resources.GetObject("Button_Zapisz.BackgroundImage"), System.Drawing.Image)
        Me.Button_Zapisz.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Zapisz.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Zapisz.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Zapisz.Image = CType(resources.GetObject("Button_Zapisz.Image"), System.Drawing.Image)
        Me.Button_Zapisz.Location = New System.Drawing.Point(697, 552)
        Me.Button_Zapisz.Name = "Button_Zapisz"
        Me.Button_Zapisz.Size = New System.Drawing.Size(131, 42)
        Me.Button_Zapisz.TabIndex = 83
        Me.Button_Zapisz.Text = "Rozpocznij import"
        Me.Button_Zapisz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Zapisz.UseVisualStyleBackColor = True
        '
        'Button_Plik
        '
        Me.Button_Plik.BackgroundImage = CType(resources.GetObject("Button_Plik.BackgroundImage"), System.Drawing.Image)
        Me.Button_Plik.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Plik.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Button_Plik.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Plik.Image = CType(resources.GetObject("Button_Plik.Image"), System.Drawing.Image)
        Me.Button_Plik.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Plik.Location = New System.Drawing.Point(301, 141)
        Me.Button_Plik.Name = "Button_Plik"
        Me.Button_Plik.Size = New System.Drawing.Size(176, 42)
        Me.Button_Plik.TabIndex = 2
        Me.Button_Plik.Text = "Wskaż plik"
        Me.Button_Plik.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button_Plik.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Plik.UseVisualStyleBackColor = True
        '
        'RadioButton_Czas
        '
        Me.RadioButton_Czas.AutoSize = True
        Me.RadioButton_Czas.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Czas.Checked = True
        Me.RadioButton_Czas.Location = New System.Drawing.Point(17, 15)
        Me.RadioButton_Czas.Name = "RadioButton_Czas"
        Me.RadioButton_Czas.Size = New System.Drawing.Size(77, 17)
        Me.RadioButton_Czas.TabIndex = 88
        Me.RadioButton_Czas.TabStop = True
        Me.RadioButton_Czas.Text = "Czas pracy"
        Me.RadioButton_Czas.UseVisualStyleBackColor = False
        '
        'RadioButton_Nieobecnosci
        '
        Me.RadioButton_Nieobecnosci.AutoSize = True
        Me.RadioButton_Nieobecnosci.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Nieobecnosci.Location = New System.Drawing.Point(446, 15)
        Me.RadioButton_Nieobecnosci.Name = "RadioButton_Nieobecnosci"
        Me.RadioButton_Nieobecnosci.Size = New System.Drawing.Size(90, 17)
        Me.RadioButton_Nieobecnosci.TabIndex = 89
        Me.RadioButton_Nieobecnosci.Text = "Nieobecności"
        Me.RadioButton_Nieobecnosci.UseVisualStyleBackColor = False
        '
        'RadioButton_Dodatki
        '
        Me.RadioButton_Dodatki.AutoSize = True
        Me.RadioButton_Dodatki.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Dodatki.Location = New System.Drawing.Point(655, 38)
        Me.RadioButton_Dodatki.Name = "RadioButton_Dodatki"
        Me.RadioButton_Dodatki.Size = New System.Drawing.Size(107, 17)
        Me.RadioButton_Dodatki.TabIndex = 90
        Me.RadioButton_Dodatki.Text = "Dodatki płacowe"
        Me.RadioButton_Dodatki.UseVisualStyleBackColor = False
        '
        'Label_Strefa
        '
        Me.Label_Strefa.AutoSize = True
        Me.Label_Strefa.Location = New System.Drawing.Point(14, 126)
        Me.Label_Strefa.Name = "Label_Strefa"
        Me.Label_Strefa.Size = New System.Drawing.Size(73, 13)
        Me.Label_Strefa.TabIndex = 93
        Me.Label_Strefa.Text = "Strefa pracy : "
        '
        'ComboBox_Strefa
        '
        Me.ComboBox_Strefa.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Strefa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Strefa.FormattingEnabled = True
        Me.ComboBox_Strefa.Location = New System.Drawing.Point(17, 142)
        Me.ComboBox_Strefa.Name = "ComboBox_Strefa"
        Me.ComboBox_Strefa.Size = New System.Drawing.Size(249, 21)
        Me.ComboBox_Strefa.TabIndex = 92
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(491, 124)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 91
        Me.Label1.Text = "Plik do importu : "
        '
        'Label_Ostatnio
        '
        Me.Label_Ostatnio.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Ostatnio.BackColor = System.Drawing.Color.Transparent
        Me.Label_Ostatnio.Location = New System.Drawing.Point(9, 555)
        Me.Label_Ostatnio.Name = "Label_Ostatnio"
        Me.Label_Ostatnio.Size = New System.Drawing.Size(674, 37)
        Me.Label_Ostatnio.TabIndex = 93
        Me.Label_Ostatnio.Text = "brak błędów"
        Me.Label_Ostatnio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGridView1
        '
        Me.DataGridView1.AccessibleName = ""
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.LightSkyBlue
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.Orange
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridView1.EnableHeadersVisualStyles = False
        Me.DataGridView1.GridColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowTemplate.Height = 18
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(809, 274)
        Me.DataGridView1.TabIndex = 87
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(9, 260)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(819, 286)
        Me.TableLayoutPanel1.TabIndex = 95
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DataGridView1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(5, 7)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 6, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(809, 274)
        Me.Panel1.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(20, 244)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 13)
        Me.Label2.TabIndex = 96
        Me.Label2.Text = "Wynik importu danych"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel2.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(9, 34)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(817, 207)
        Me.TableLayoutPanel2.TabIndex = 97
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.RadioButton_Diety)
        Me.Panel2.Controls.Add(Me.NumericUpDown_Rok)
        Me.Panel2.Controls.Add(Me.Label_Rok_Miesiac)
        Me.Panel2.Controls.Add(Me.ComboBox_Miesiac)
        Me.Panel2.Controls.Add(Me.RadioButton_ZmianaStrefyPracy)
        Me.Panel2.Controls.Add(Me.RadioButton_CzasPracy_XLS)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.CheckBox_All_Files)
        Me.Panel2.Controls.Add(Me.RadioButton_CzasPracy_Monday)
        Me.Panel2.Controls.Add(Me.RadioButton_Nieobecnosci_Roger)
        Me.Panel2.Controls.Add(Me.RadioButton_CzasPracy_ROGER)
        Me.Panel2.Controls.Add(Me.RadioButton_Kadromierz)
        Me.Panel2.Controls.Add(Me.RadioButton_Zestawienia)
        Me.Panel2.Controls.Add(Me.RadioButton_Stawki)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.Label_Strefa)
        Me.Panel2.Controls.Add(Me.Button_Plik)
        Me.Panel2.Controls.Add(Me.ComboBox_Strefa)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.RadioButton_Czas)
        Me.Panel2.Controls.Add(Me.RadioButton_Dodatki)
        Me.Panel2.Controls.Add(Me.RadioButton_Nieobecnosci)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(5, 7)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 6, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(807, 195)
        Me.Panel2.TabIndex = 0
        '
        'RadioButton_Diety
        '
        Me.RadioButton_Diety.AutoSize = True
        Me.RadioButton_Diety.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Diety.Location = New System.Drawing.Point(655, 61)
        Me.RadioButton_Diety.Name = "RadioButton_Diety"
        Me.RadioButton_Diety.Size = New System.Drawing.Size(103, 17)
        Me.RadioButton_Diety.TabIndex = 108
        Me.RadioButton_Diety.Text = "Diety kierowców"
        Me.RadioButton_Diety.UseVisualStyleBackColor = False
        '
        'NumericUpDown_Rok
        '
        Me.NumericUpDown_Rok.Location = New System.Drawing.Point(98, 164)
        Me.NumericUpDown_Rok.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NumericUpDown_Rok.Minimum = New Decimal(New Integer() {2025, 0, 0, 0})
        Me.NumericUpDown_Rok.Name = "NumericUpDown_Rok"
        Me.NumericUpDown_Rok.Size = New System.Drawing.Size(68, 20)
        Me.NumericUpDown_Rok.TabIndex = 88
        Me.NumericUpDown_Rok.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NumericUpDown_Rok.Value = New Decimal(New Integer() {2025, 0, 0, 0})
        '
        'Label_Rok_Miesiac
        '
        Me.Label_Rok_Miesiac.AutoSize = True
        Me.Label_Rok_Miesiac.Location = New System.Drawing.Point(21, 169)
        Me.Label_Rok_Miesiac.Name = "Label_Rok_Miesiac"
        Me.Label_Rok_Miesiac.Size = New System.Drawing.Size(71, 13)
        Me.Label_Rok_Miesiac.TabIndex = 107
        Me.Label_Rok_Miesiac.Text = "rok/miesiąc : "
        '
        'ComboBox_Miesiac
        '
        Me.ComboBox_Miesiac.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_Miesiac.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Miesiac.FormattingEnabled = True
        Me.ComboBox_Miesiac.Items.AddRange(New Object() {"Styczeń", "Luty", "Marzec", "Kwiecień", "Maj", "Czerwiec", "Lipiec", "Sierpień", "Wrzesień", "Październik", "Listopad", "Grudzień"})
        Me.ComboBox_Miesiac.Location = New System.Drawing.Point(172, 163)
        Me.ComboBox_Miesiac.Name = "ComboBox_Miesiac"
        Me.ComboBox_Miesiac.Size = New System.Drawing.Size(94, 21)
        Me.ComboBox_Miesiac.TabIndex = 106
        '
        'RadioButton_ZmianaStrefyPracy
        '
        Me.RadioButton_ZmianaStrefyPracy.AutoSize = True
        Me.RadioButton_ZmianaStrefyPracy.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_ZmianaStrefyPracy.Location = New System.Drawing.Point(172, 61)
        Me.RadioButton_ZmianaStrefyPracy.Name = "RadioButton_ZmianaStrefyPracy"
        Me.RadioButton_ZmianaStrefyPracy.Size = New System.Drawing.Size(117, 17)
        Me.RadioButton_ZmianaStrefyPracy.TabIndex = 105
        Me.RadioButton_ZmianaStrefyPracy.Text = "Zmiana strefy pracy"
        Me.RadioButton_ZmianaStrefyPracy.UseVisualStyleBackColor = False
        '
        'RadioButton_CzasPracy_XLS
        '
        Me.RadioButton_CzasPracy_XLS.AutoSize = True
        Me.RadioButton_CzasPracy_XLS.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_CzasPracy_XLS.Location = New System.Drawing.Point(319, 38)
        Me.RadioButton_CzasPracy_XLS.Name = "RadioButton_CzasPracy_XLS"
        Me.RadioButton_CzasPracy_XLS.Size = New System.Drawing.Size(106, 17)
        Me.RadioButton_CzasPracy_XLS.TabIndex = 104
        Me.RadioButton_CzasPracy_XLS.Text = "Czas pracy (XLS)"
        Me.RadioButton_CzasPracy_XLS.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(494, 142)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(301, 40)
        Me.Label4.TabIndex = 103
        '
        'CheckBox_All_Files
        '
        Me.CheckBox_All_Files.AutoSize = True
        Me.CheckBox_All_Files.Location = New System.Drawing.Point(301, 123)
        Me.CheckBox_All_Files.Name = "CheckBox_All_Files"
        Me.CheckBox_All_Files.Size = New System.Drawing.Size(176, 17)
        Me.CheckBox_All_Files.TabIndex = 102
        Me.CheckBox_All_Files.Text = "Wczytaj wszystkie pliki z folderu"
        Me.CheckBox_All_Files.UseVisualStyleBackColor = True
        '
        'RadioButton_CzasPracy_Monday
        '
        Me.RadioButton_CzasPracy_Monday.AutoSize = True
        Me.RadioButton_CzasPracy_Monday.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_CzasPracy_Monday.Location = New System.Drawing.Point(250, 15)
        Me.RadioButton_CzasPracy_Monday.Name = "RadioButton_CzasPracy_Monday"
        Me.RadioButton_CzasPracy_Monday.Size = New System.Drawing.Size(146, 17)
        Me.RadioButton_CzasPracy_Monday.TabIndex = 101
        Me.RadioButton_CzasPracy_Monday.Text = "Czas pracy (monday.com)"
        Me.RadioButton_CzasPracy_Monday.UseVisualStyleBackColor = False
        '
        'RadioButton_Nieobecnosci_Roger
        '
        Me.RadioButton_Nieobecnosci_Roger.AutoSize = True
        Me.RadioButton_Nieobecnosci_Roger.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Nieobecnosci_Roger.Location = New System.Drawing.Point(446, 38)
        Me.RadioButton_Nieobecnosci_Roger.Name = "RadioButton_Nieobecnosci_Roger"
        Me.RadioButton_Nieobecnosci_Roger.Size = New System.Drawing.Size(153, 17)
        Me.RadioButton_Nieobecnosci_Roger.TabIndex = 100
        Me.RadioButton_Nieobecnosci_Roger.Text = "Nieobecności (Roger RCP)"
        Me.RadioButton_Nieobecnosci_Roger.UseVisualStyleBackColor = False
        '
        'RadioButton_CzasPracy_ROGER
        '
        Me.RadioButton_CzasPracy_ROGER.AutoSize = True
        Me.RadioButton_CzasPracy_ROGER.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_CzasPracy_ROGER.Location = New System.Drawing.Point(172, 38)
        Me.RadioButton_CzasPracy_ROGER.Name = "RadioButton_CzasPracy_ROGER"
        Me.RadioButton_CzasPracy_ROGER.Size = New System.Drawing.Size(140, 17)
        Me.RadioButton_CzasPracy_ROGER.TabIndex = 99
        Me.RadioButton_CzasPracy_ROGER.Text = "Czas pracy (Roger RCP)"
        Me.RadioButton_CzasPracy_ROGER.UseVisualStyleBackColor = False
        '
        'RadioButton_Kadromierz
        '
        Me.RadioButton_Kadromierz.AutoSize = True
        Me.RadioButton_Kadromierz.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Kadromierz.Location = New System.Drawing.Point(17, 38)
        Me.RadioButton_Kadromierz.Name = "RadioButton_Kadromierz"
        Me.RadioButton_Kadromierz.Size = New System.Drawing.Size(149, 17)
        Me.RadioButton_Kadromierz.TabIndex = 98
        Me.RadioButton_Kadromierz.Text = "Czas pracy (Kadromierz.pl)"
        Me.RadioButton_Kadromierz.UseVisualStyleBackColor = False
        '
        'RadioButton_Zestawienia
        '
        Me.RadioButton_Zestawienia.AutoSize = True
        Me.RadioButton_Zestawienia.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Zestawienia.Location = New System.Drawing.Point(103, 15)
        Me.RadioButton_Zestawienia.Name = "RadioButton_Zestawienia"
        Me.RadioButton_Zestawienia.Size = New System.Drawing.Size(141, 17)
        Me.RadioButton_Zestawienia.TabIndex = 97
        Me.RadioButton_Zestawienia.Text = "Czas pracy (zestawienia)"
        Me.RadioButton_Zestawienia.UseVisualStyleBackColor = False
        '
        'RadioButton_Stawki
        '
        Me.RadioButton_Stawki.AutoSize = True
        Me.RadioButton_Stawki.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton_Stawki.Location = New System.Drawing.Point(655, 15)
        Me.RadioButton_Stawki.Name = "RadioButton_Stawki"
        Me.RadioButton_Stawki.Size = New System.Drawing.Size(136, 17)
        Me.RadioButton_Stawki.TabIndex = 96
        Me.RadioButton_Stawki.Text = "Stawki zaszeregowania"
        Me.RadioButton_Stawki.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RB_Laczona)
        Me.GroupBox1.Controls.Add(Me.RB_Atrybut)
        Me.GroupBox1.Controls.Add(Me.RB_Imie)
        Me.GroupBox1.Controls.Add(Me.RB_Akronim)
        Me.GroupBox1.Controls.Add(Me.RB_Nazwisko)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 75)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(785, 39)
        Me.GroupBox1.TabIndex = 94
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Identyfikacja na podstawie "
        '
        'RB_Laczona
        '
        Me.RB_Laczona.AutoSize = True
        Me.RB_Laczona.Location = New System.Drawing.Point(575, 15)
        Me.RB_Laczona.Name = "RB_Laczona"
        Me.RB_Laczona.Size = New System.Drawing.Size(107, 17)
        Me.RB_Laczona.TabIndex = 4
        Me.RB_Laczona.Text = "kolumna łączona"
        Me.RB_Laczona.UseVisualStyleBackColor = True
        '
        'RB_Atrybut
        '
        Me.RB_Atrybut.AutoSize = True
        Me.RB_Atrybut.Location = New System.Drawing.Point(421, 15)
        Me.RB_Atrybut.Name = "RB_Atrybut"
        Me.RB_Atrybut.Size = New System.Drawing.Size(121, 17)
        Me.RB_Atrybut.TabIndex = 3
        Me.RB_Atrybut.Text = "atrybutu pracownika"
        Me.RB_Atrybut.UseVisualStyleBackColor = True
        '
        'RB_Imie
        '
        Me.RB_Imie.AutoSize = True
        Me.RB_Imie.Location = New System.Drawing.Point(183, 15)
        Me.RB_Imie.Name = "RB_Imie"
        Me.RB_Imie.Size = New System.Drawing.Size(109, 17)
        Me.RB_Imie.TabIndex = 2
        Me.RB_Imie.Text = "imienia i nazwiska"
        Me.RB_Imie.UseVisualStyleBackColor = True
        '
        'RB_Akronim
        '
        Me.RB_Akronim.AutoSize = True
        Me.RB_Akronim.Location = New System.Drawing.Point(330, 15)
        Me.RB_Akronim.Name = "RB_Akronim"
        Me.RB_Akronim.Size = New System.Drawing.Size(68, 17)
        Me.RB_Akronim.TabIndex = 1
        Me.RB_Akronim.Text = "akronimu"
        Me.RB_Akronim.UseVisualStyleBackColor = True
        '
        'RB_Nazwisko
        '
        Me.RB_Nazwisko.AutoSize = True
        Me.RB_Nazwisko.Checked = True
        Me.RB_Nazwisko.Location = New System.Drawing.Point(47, 15)
        Me.RB_Nazwisko.Name = "RB_Nazwisko"
        Me.RB_Nazwisko.Size = New System.Drawing.Size(109, 17)
        Me.RB_Nazwisko.TabIndex = 0
        Me.RB_Nazwisko.TabStop = True
        Me.RB_Nazwisko.Text = "nazwiska i imienia"
        Me.RB_Nazwisko.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label3.Location = New System.Drawing.Point(20, 27)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 13)
        Me.Label3.TabIndex = 98
        Me.Label3.Text = "Wskaż co będzie importowane"
        '
        'JK_Import_DorreLor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(840, 635)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.Label_Ostatnio)
        Me.Controls.Add(Me.Button_Zapisz)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(854, 649)
        Me.Name = "JK_Import_DorreLor"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Import DorreLor"
        Me.Controls.SetChildIndex(Me.Button_Zapisz, 0)
        Me.Controls.SetChildIndex(Me.Label_Ostatnio, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.NumericUpDown_Rok, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
