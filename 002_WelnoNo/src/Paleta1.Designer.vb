Partial Class Paleta1
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        Label1 = New Label()
        ListView1 = New ListView()
        ColumnHeader1 = New ColumnHeader()
        ColumnHeader2 = New ColumnHeader()
        ColumnHeader3 = New ColumnHeader()
        ContextMenuStrip1 = New ContextMenuStrip(components)
        DodajEtazuToolStripMenuItem = New ToolStripMenuItem()
        IzmjeniPodatkeToolStripMenuItem = New ToolStripMenuItem()
        ZumirajNaEtazuToolStripMenuItem = New ToolStripMenuItem()
        PomakniGoreToolStripMenuItem = New ToolStripMenuItem()
        PomakniDoljeToolStripMenuItem = New ToolStripMenuItem()
        ObrisiEtazuToolStripMenuItem = New ToolStripMenuItem()
        GroupBox1 = New GroupBox()
        RadioButton3 = New RadioButton()
        RadioButton2 = New RadioButton()
        RadioButton1 = New RadioButton()
        Label2 = New Label()
        NumericUpDown1 = New NumericUpDown()
        Label3 = New Label()
        NumericUpDown2 = New NumericUpDown()
        GroupBox2 = New GroupBox()
        Label9 = New Label()
        Button32 = New Button()
        NumericUpDown3 = New NumericUpDown()
        Button30 = New Button()
        Button31 = New Button()
        Button26 = New Button()
        Button28 = New Button()
        Button29 = New Button()
        RadioButton6 = New RadioButton()
        Button25 = New Button()
        Button27 = New Button()
        RadioButton5 = New RadioButton()
        RadioButton4 = New RadioButton()
        TextBox1 = New TextBox()
        Label6 = New Label()
        Label5 = New Label()
        Label4 = New Label()
        Label7 = New Label()
        GroupBox3 = New GroupBox()
        RadioButton9 = New RadioButton()
        RadioButton8 = New RadioButton()
        RadioButton7 = New RadioButton()
        Button34 = New Button()
        Button35 = New Button()
        Button36 = New Button()
        GroupBox4 = New GroupBox()
        NumericUpDown4 = New NumericUpDown()
        Button53 = New Button()
        Button52 = New Button()
        Button51 = New Button()
        Button50 = New Button()
        Button49 = New Button()
        Button48 = New Button()
        Label11 = New Label()
        Label10 = New Label()
        Button47 = New Button()
        Button46 = New Button()
        ListView2 = New ListView()
        ColumnHeader4 = New ColumnHeader()
        RadioButton14 = New RadioButton()
        RadioButton13 = New RadioButton()
        RadioButton12 = New RadioButton()
        CheckBox2 = New CheckBox()
        CheckBox1 = New CheckBox()
        Button45 = New Button()
        Button44 = New Button()
        Button43 = New Button()
        Button42 = New Button()
        Button41 = New Button()
        Button40 = New Button()
        Button39 = New Button()
        Button38 = New Button()
        Button37 = New Button()
        RadioButton11 = New RadioButton()
        PictureBox1 = New PictureBox()
        RadioButton10 = New RadioButton()
        PictureBox2 = New PictureBox()
        CheckBox3 = New CheckBox()
        ImageList1 = New ImageList(components)
        ImageList2 = New ImageList(components)
        Button33 = New Button()
        Button24 = New Button()
        Button23 = New Button()
        Button22 = New Button()
        Button21 = New Button()
        Button20 = New Button()
        Button19 = New Button()
        Button18 = New Button()
        Button17 = New Button()
        Button16 = New Button()
        Button15 = New Button()
        Button14 = New Button()
        Button13 = New Button()
        Button12 = New Button()
        Button11 = New Button()
        Button10 = New Button()
        Button9 = New Button()
        Button8 = New Button()
        Button7 = New Button()
        Button6 = New Button()
        Button5 = New Button()
        Button4 = New Button()
        Button3 = New Button()
        Button2 = New Button()
        Button1 = New Button()
        GroupBox5 = New GroupBox()
        Label13 = New Label()
        NumericUpDown5 = New NumericUpDown()
        Label12 = New Label()
        ContextMenuStrip1.SuspendLayout()
        GroupBox1.SuspendLayout()
        CType(NumericUpDown1, ComponentModel.ISupportInitialize).BeginInit()
        CType(NumericUpDown2, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox2.SuspendLayout()
        CType(NumericUpDown3, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox3.SuspendLayout()
        GroupBox4.SuspendLayout()
        CType(NumericUpDown4, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox2, ComponentModel.ISupportInitialize).BeginInit()
        GroupBox5.SuspendLayout()
        CType(NumericUpDown5, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        '
        ' Label1
        '
        Label1.AutoSize = True
        Label1.Location = New Point(10, 20)
        Label1.Name = "Label1"
        Label1.Size = New Size(28, 13)
        Label1.TabIndex = 0
        Label1.Text = "Alat:"
        '
        ' ListView1
        '
        ListView1.Columns.AddRange(New ColumnHeader() {ColumnHeader1, ColumnHeader2, ColumnHeader3})
        ListView1.ContextMenuStrip = ContextMenuStrip1
        ListView1.FullRowSelect = True
        ListView1.GridLines = True
        ListView1.HideSelection = False
        ListView1.Location = New Point(7, 75)
        ListView1.MultiSelect = False
        ListView1.Name = "ListView1"
        ListView1.Size = New Size(257, 87)
        ListView1.TabIndex = 6
        ListView1.UseCompatibleStateImageBehavior = False
        ListView1.View = View.Details
        '
        ' ColumnHeader1
        '
        ColumnHeader1.Text = "Br.:"
        ColumnHeader1.Width = 30
        '
        ' ColumnHeader2
        '
        ColumnHeader2.Text = "Naziv etaže:"
        ColumnHeader2.Width = 110
        '
        ' ColumnHeader3
        '
        ColumnHeader3.Text = "Visina etaže:"
        ColumnHeader3.Width = 80
        '
        ' ContextMenuStrip1
        '
        ContextMenuStrip1.Items.AddRange(New ToolStripItem() {DodajEtazuToolStripMenuItem, IzmjeniPodatkeToolStripMenuItem, ZumirajNaEtazuToolStripMenuItem, PomakniGoreToolStripMenuItem, PomakniDoljeToolStripMenuItem, ObrisiEtazuToolStripMenuItem})
        ContextMenuStrip1.Name = "ContextMenuStrip1"
        ContextMenuStrip1.Size = New Size(163, 136)
        '
        ' DodajEtazuToolStripMenuItem
        '
        DodajEtazuToolStripMenuItem.Name = "DodajEtazuToolStripMenuItem"
        DodajEtazuToolStripMenuItem.Size = New Size(162, 22)
        DodajEtazuToolStripMenuItem.Text = "Dodaj etazu"
        '
        ' IzmjeniPodatkeToolStripMenuItem
        '
        IzmjeniPodatkeToolStripMenuItem.Name = "IzmjeniPodatkeToolStripMenuItem"
        IzmjeniPodatkeToolStripMenuItem.Size = New Size(162, 22)
        IzmjeniPodatkeToolStripMenuItem.Text = "Izmjeni podatke"
        '
        ' ZumirajNaEtazuToolStripMenuItem
        '
        ZumirajNaEtazuToolStripMenuItem.Name = "ZumirajNaEtazuToolStripMenuItem"
        ZumirajNaEtazuToolStripMenuItem.Size = New Size(162, 22)
        ZumirajNaEtazuToolStripMenuItem.Text = "Zumiraj na etazu"
        '
        ' PomakniGoreToolStripMenuItem
        '
        PomakniGoreToolStripMenuItem.Name = "PomakniGoreToolStripMenuItem"
        PomakniGoreToolStripMenuItem.Size = New Size(162, 22)
        PomakniGoreToolStripMenuItem.Text = "Pomakni gore"
        '
        ' PomakniDoljeToolStripMenuItem
        '
        PomakniDoljeToolStripMenuItem.Name = "PomakniDoljeToolStripMenuItem"
        PomakniDoljeToolStripMenuItem.Size = New Size(162, 22)
        PomakniDoljeToolStripMenuItem.Text = "Pomakni dolje"
        '
        ' ObrisiEtazuToolStripMenuItem
        '
        ObrisiEtazuToolStripMenuItem.Name = "ObrisiEtazuToolStripMenuItem"
        ObrisiEtazuToolStripMenuItem.Size = New Size(162, 22)
        ObrisiEtazuToolStripMenuItem.Text = "Obrisi etazu"
        '
        ' GroupBox1
        '
        GroupBox1.Controls.Add(RadioButton3)
        GroupBox1.Controls.Add(RadioButton2)
        GroupBox1.Controls.Add(RadioButton1)
        GroupBox1.Location = New Point(6, 164)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(257, 47)
        GroupBox1.TabIndex = 20
        GroupBox1.TabStop = False
        GroupBox1.Text = "Tip hidrauličkog proračuna:"
        '
        ' RadioButton3
        '
        RadioButton3.AutoSize = True
        RadioButton3.Location = New Point(151, 18)
        RadioButton3.Name = "RadioButton3"
        RadioButton3.Size = New Size(100, 17)
        RadioButton3.TabIndex = 2
        RadioButton3.TabStop = True
        RadioButton3.Text = "HRN EN 12056"
        RadioButton3.UseVisualStyleBackColor = True
        '
        ' RadioButton2
        '
        RadioButton2.AutoSize = True
        RadioButton2.Location = New Point(84, 18)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New Size(60, 17)
        RadioButton2.TabIndex = 1
        RadioButton2.TabStop = True
        RadioButton2.Text = "Saming"
        RadioButton2.UseVisualStyleBackColor = True
        '
        ' RadioButton1
        '
        RadioButton1.AutoSize = True
        RadioButton1.Location = New Point(7, 18)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New Size(71, 17)
        RadioButton1.TabIndex = 0
        RadioButton1.TabStop = True
        RadioButton1.Text = "DIN 1986"
        RadioButton1.UseVisualStyleBackColor = True
        '
        ' Label2
        '
        Label2.AutoSize = True
        Label2.Location = New Point(4, 16)
        Label2.Name = "Label2"
        Label2.Size = New Size(81, 13)
        Label2.TabIndex = 21
        Label2.Text = "Min. prof. cijevi:"
        '
        ' NumericUpDown1
        '
        NumericUpDown1.Location = New Point(31, 35)
        NumericUpDown1.Maximum = New Decimal(New Integer() {250, 0, 0, 0})
        NumericUpDown1.Minimum = New Decimal(New Integer() {32, 0, 0, 0})
        NumericUpDown1.Name = "NumericUpDown1"
        NumericUpDown1.Size = New Size(49, 20)
        NumericUpDown1.TabIndex = 22
        NumericUpDown1.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        ' Label3
        '
        Label3.AutoSize = True
        Label3.Location = New Point(88, 16)
        Label3.Name = "Label3"
        Label3.Size = New Size(64, 13)
        Label3.TabIndex = 23
        Label3.Text = "Ispunjenost:"
        '
        ' NumericUpDown2
        '
        NumericUpDown2.Location = New Point(91, 36)
        NumericUpDown2.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        NumericUpDown2.Name = "NumericUpDown2"
        NumericUpDown2.Size = New Size(40, 20)
        NumericUpDown2.TabIndex = 24
        NumericUpDown2.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        ' GroupBox2
        '
        GroupBox2.Controls.Add(Label9)
        GroupBox2.Controls.Add(Button32)
        GroupBox2.Controls.Add(NumericUpDown3)
        GroupBox2.Controls.Add(Button30)
        GroupBox2.Controls.Add(Button31)
        GroupBox2.Controls.Add(Button26)
        GroupBox2.Controls.Add(Button28)
        GroupBox2.Controls.Add(Button29)
        GroupBox2.Controls.Add(RadioButton6)
        GroupBox2.Controls.Add(Button25)
        GroupBox2.Controls.Add(Button27)
        GroupBox2.Controls.Add(RadioButton5)
        GroupBox2.Controls.Add(RadioButton4)
        GroupBox2.Controls.Add(TextBox1)
        GroupBox2.Controls.Add(Label6)
        GroupBox2.Controls.Add(Label5)
        GroupBox2.Controls.Add(Label4)
        GroupBox2.Controls.Add(Label2)
        GroupBox2.Controls.Add(NumericUpDown1)
        GroupBox2.Controls.Add(Label3)
        GroupBox2.Controls.Add(NumericUpDown2)
        GroupBox2.Location = New Point(6, 260)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(256, 119)
        GroupBox2.TabIndex = 31
        GroupBox2.TabStop = False
        GroupBox2.Text = "Hidraulički proračun"
        '
        ' Label9
        '
        Label9.AutoSize = True
        Label9.Location = New Point(159, 16)
        Label9.Name = "Label9"
        Label9.Size = New Size(40, 13)
        Label9.TabIndex = 36
        Label9.Text = "Pad(%)"
        '
        ' Button32
        '
        Button32.Image = My.Resources.Resources.H
        Button32.Location = New Point(225, 88)
        Button32.Name = "Button32"
        Button32.Size = New Size(25, 25)
        Button32.TabIndex = 33
        Button32.UseVisualStyleBackColor = True
        '
        ' NumericUpDown3
        '
        NumericUpDown3.DecimalPlaces = 1
        NumericUpDown3.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        NumericUpDown3.Location = New Point(156, 35)
        NumericUpDown3.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        NumericUpDown3.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        NumericUpDown3.Name = "NumericUpDown3"
        NumericUpDown3.Size = New Size(43, 20)
        NumericUpDown3.TabIndex = 35
        NumericUpDown3.Value = New Decimal(New Integer() {15, 0, 0, 65536})
        '
        ' Button30
        '
        Button30.Image = My.Resources.Resources.D
        Button30.Location = New Point(163, 88)
        Button30.Name = "Button30"
        Button30.Size = New Size(25, 25)
        Button30.TabIndex = 35
        Button30.UseVisualStyleBackColor = True
        '
        ' Button31
        '
        Button31.Image = My.Resources.Resources.S
        Button31.Location = New Point(194, 88)
        Button31.Name = "Button31"
        Button31.Size = New Size(25, 25)
        Button31.TabIndex = 32
        Button31.UseVisualStyleBackColor = True
        '
        ' Button26
        '
        Button26.Image = My.Resources._1
        Button26.Location = New Point(38, 88)
        Button26.Name = "Button26"
        Button26.Size = New Size(25, 25)
        Button26.TabIndex = 33
        Button26.UseVisualStyleBackColor = True
        '
        ' Button28
        '
        Button28.Location = New Point(132, 88)
        Button28.Name = "Button28"
        Button28.Size = New Size(25, 25)
        Button28.TabIndex = 33
        Button28.UseVisualStyleBackColor = True
        Button28.Visible = False
        '
        ' Button29
        '
        Button29.Image = My.Resources.Resources._3
        Button29.Location = New Point(99, 88)
        Button29.Name = "Button29"
        Button29.Size = New Size(25, 25)
        Button29.TabIndex = 34
        Button29.UseVisualStyleBackColor = True
        '
        ' RadioButton6
        '
        RadioButton6.AutoSize = True
        RadioButton6.Location = New Point(161, 63)
        RadioButton6.Name = "RadioButton6"
        RadioButton6.Size = New Size(85, 17)
        RadioButton6.TabIndex = 35
        RadioButton6.TabStop = True
        RadioButton6.Text = "Temeljni vod"
        RadioButton6.UseVisualStyleBackColor = True
        '
        ' Button25
        '
        Button25.Image = My.Resources.tocka_proracuna
        Button25.Location = New Point(7, 88)
        Button25.Name = "Button25"
        Button25.Size = New Size(25, 25)
        Button25.TabIndex = 32
        Button25.UseVisualStyleBackColor = True
        '
        ' Button27
        '
        Button27.Image = My.Resources._2
        Button27.Location = New Point(69, 88)
        Button27.Name = "Button27"
        Button27.Size = New Size(25, 25)
        Button27.TabIndex = 32
        Button27.UseVisualStyleBackColor = True
        '
        ' RadioButton5
        '
        RadioButton5.AutoSize = True
        RadioButton5.Location = New Point(79, 63)
        RadioButton5.Name = "RadioButton5"
        RadioButton5.Size = New Size(78, 17)
        RadioButton5.TabIndex = 34
        RadioButton5.TabStop = True
        RadioButton5.Text = "Horizontala"
        RadioButton5.UseVisualStyleBackColor = True
        '
        ' RadioButton4
        '
        RadioButton4.AutoSize = True
        RadioButton4.Location = New Point(6, 63)
        RadioButton4.Name = "RadioButton4"
        RadioButton4.Size = New Size(66, 17)
        RadioButton4.TabIndex = 33
        RadioButton4.TabStop = True
        RadioButton4.Text = "Vertikala"
        RadioButton4.UseVisualStyleBackColor = True
        '
        ' TextBox1
        '
        TextBox1.Location = New Point(207, 35)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(43, 20)
        TextBox1.TabIndex = 32
        TextBox1.Text = "A1"
        '
        ' Label6
        '
        Label6.AutoSize = True
        Label6.Location = New Point(205, 16)
        Label6.Name = "Label6"
        Label6.Size = New Size(46, 13)
        Label6.TabIndex = 27
        Label6.Text = "Pozicija:"
        '
        ' Label5
        '
        Label5.AutoSize = True
        Label5.Location = New Point(134, 40)
        Label5.Name = "Label5"
        Label5.Size = New Size(15, 13)
        Label5.TabIndex = 26
        Label5.Text = "%"
        '
        ' Label4
        '
        Label4.AutoSize = True
        Label4.Location = New Point(6, 38)
        Label4.Name = "Label4"
        Label4.Size = New Size(23, 13)
        Label4.TabIndex = 25
        Label4.Text = "DN"
        '
        ' Label7
        '
        Label7.AutoSize = True
        Label7.Location = New Point(50, 382)
        Label7.Name = "Label7"
        Label7.Size = New Size(148, 13)
        Label7.TabIndex = 32
        Label7.Text = "© Copyright 2025, Example Company"
        '
        ' GroupBox3
        '
        GroupBox3.Controls.Add(RadioButton9)
        GroupBox3.Controls.Add(RadioButton8)
        GroupBox3.Controls.Add(RadioButton7)
        GroupBox3.Location = New Point(6, 211)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New Size(256, 44)
        GroupBox3.TabIndex = 35
        GroupBox3.TabStop = False
        GroupBox3.Text = "Tip odvodnje"
        '
        ' RadioButton9
        '
        RadioButton9.AutoSize = True
        RadioButton9.Location = New Point(173, 18)
        RadioButton9.Name = "RadioButton9"
        RadioButton9.Size = New Size(70, 17)
        RadioButton9.TabIndex = 2
        RadioButton9.TabStop = True
        RadioButton9.Text = "Mjesovita"
        RadioButton9.UseVisualStyleBackColor = True
        '
        ' RadioButton8
        '
        RadioButton8.AutoSize = True
        RadioButton8.Location = New Point(85, 18)
        RadioButton8.Name = "RadioButton8"
        RadioButton8.Size = New Size(73, 17)
        RadioButton8.TabIndex = 1
        RadioButton8.TabStop = True
        RadioButton8.Text = "Oborinska"
        RadioButton8.UseVisualStyleBackColor = True
        '
        ' RadioButton7
        '
        RadioButton7.AutoSize = True
        RadioButton7.Location = New Point(6, 18)
        RadioButton7.Name = "RadioButton7"
        RadioButton7.Size = New Size(73, 17)
        RadioButton7.TabIndex = 0
        RadioButton7.TabStop = True
        RadioButton7.Text = "Sanitarna "
        RadioButton7.UseVisualStyleBackColor = True
        '
        ' Button34
        '
        Button34.Location = New Point(6, 16)
        Button34.Name = "Button34"
        Button34.Size = New Size(75, 23)
        Button34.TabIndex = 38
        Button34.Text = "Luk 45°"
        Button34.UseVisualStyleBackColor = True
        '
        ' Button35
        '
        Button35.Location = New Point(172, 16)
        Button35.Name = "Button35"
        Button35.Size = New Size(75, 23)
        Button35.TabIndex = 39
        Button35.Text = "Racva 45°"
        Button35.UseVisualStyleBackColor = True
        '
        ' Button36
        '
        Button36.Location = New Point(89, 16)
        Button36.Name = "Button36"
        Button36.Size = New Size(75, 23)
        Button36.TabIndex = 40
        Button36.Text = "Revizija"
        Button36.UseVisualStyleBackColor = True
        '
        ' GroupBox4
        '
        GroupBox4.Controls.Add(NumericUpDown4)
        GroupBox4.Controls.Add(Button53)
        GroupBox4.Controls.Add(Button52)
        GroupBox4.Controls.Add(Button51)
        GroupBox4.Controls.Add(Button50)
        GroupBox4.Controls.Add(Button49)
        GroupBox4.Controls.Add(Button48)
        GroupBox4.Controls.Add(Label11)
        GroupBox4.Controls.Add(Label10)
        GroupBox4.Controls.Add(Button47)
        GroupBox4.Controls.Add(Button46)
        GroupBox4.Controls.Add(ListView2)
        GroupBox4.Controls.Add(RadioButton14)
        GroupBox4.Controls.Add(RadioButton13)
        GroupBox4.Controls.Add(RadioButton12)
        GroupBox4.Controls.Add(CheckBox2)
        GroupBox4.Controls.Add(CheckBox1)
        GroupBox4.Controls.Add(Button45)
        GroupBox4.Controls.Add(Button44)
        GroupBox4.Controls.Add(Button43)
        GroupBox4.Controls.Add(Button42)
        GroupBox4.Controls.Add(Button41)
        GroupBox4.Controls.Add(Button40)
        GroupBox4.Controls.Add(Button39)
        GroupBox4.Controls.Add(Button38)
        GroupBox4.Controls.Add(Button37)
        GroupBox4.Controls.Add(RadioButton11)
        GroupBox4.Controls.Add(Button34)
        GroupBox4.Controls.Add(Button36)
        GroupBox4.Controls.Add(PictureBox1)
        GroupBox4.Controls.Add(RadioButton10)
        GroupBox4.Controls.Add(Button35)
        GroupBox4.Controls.Add(PictureBox2)
        GroupBox4.Location = New Point(7, 419)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New Size(255, 419)
        GroupBox4.TabIndex = 41
        GroupBox4.TabStop = False
        '
        ' NumericUpDown4
        '
        NumericUpDown4.DecimalPlaces = 1
        NumericUpDown4.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        NumericUpDown4.Location = New Point(145, 360)
        NumericUpDown4.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        NumericUpDown4.Name = "NumericUpDown4"
        NumericUpDown4.Size = New Size(51, 20)
        NumericUpDown4.TabIndex = 65
        '
        ' Button53
        '
        Button53.Image = My.Resources.Resources.vis
        Button53.Location = New Point(212, 331)
        Button53.Name = "Button53"
        Button53.Size = New Size(28, 23)
        Button53.TabIndex = 44
        Button53.UseVisualStyleBackColor = True
        '
        ' Button52
        '
        Button52.Location = New Point(92, 157)
        Button52.Name = "Button52"
        Button52.Size = New Size(72, 23)
        Button52.TabIndex = 64
        Button52.Text = "2D >> 3D"
        Button52.UseVisualStyleBackColor = True
        '
        ' Button51
        '
        Button51.Location = New Point(212, 357)
        Button51.Name = "Button51"
        Button51.Size = New Size(29, 23)
        Button51.TabIndex = 63
        Button51.Text = "..."
        Button51.UseVisualStyleBackColor = True
        '
        ' Button50
        '
        Button50.Location = New Point(186, 132)
        Button50.Name = "Button50"
        Button50.Size = New Size(56, 23)
        Button50.TabIndex = 62
        Button50.Text = "Cijev"
        Button50.UseVisualStyleBackColor = True
        '
        ' Button49
        '
        Button49.Location = New Point(72, 132)
        Button49.Name = "Button49"
        Button49.Size = New Size(107, 23)
        Button49.TabIndex = 61
        Button49.Text = "Klizna spojnica"
        Button49.UseVisualStyleBackColor = True
        '
        ' Button48
        '
        Button48.Location = New Point(8, 132)
        Button48.Name = "Button48"
        Button48.Size = New Size(56, 23)
        Button48.TabIndex = 60
        Button48.Text = "Sifon"
        Button48.UseVisualStyleBackColor = True
        '
        ' Label11
        '
        Label11.AutoSize = True
        Label11.Location = New Point(199, 362)
        Label11.Name = "Label11"
        Label11.Size = New Size(11, 13)
        Label11.TabIndex = 59
        Label11.Text = "°"
        '
        ' Label10
        '
        Label10.AutoSize = True
        Label10.Location = New Point(116, 360)
        Label10.Name = "Label10"
        Label10.Size = New Size(26, 13)
        Label10.TabIndex = 58
        Label10.Text = "Kut:"
        '
        ' Button47
        '
        Button47.Image = My.Resources.Resources.flip_jig
        Button47.Location = New Point(112, 218)
        Button47.Name = "Button47"
        Button47.Size = New Size(30, 30)
        Button47.TabIndex = 43
        Button47.UseVisualStyleBackColor = True
        '
        ' Button46
        '
        Button46.Location = New Point(115, 385)
        Button46.Name = "Button46"
        Button46.Size = New Size(128, 25)
        Button46.TabIndex = 56
        Button46.Text = "Ubaci objekt"
        Button46.UseVisualStyleBackColor = True
        '
        ' ListView2
        '
        ListView2.Columns.AddRange(New ColumnHeader() {ColumnHeader4})
        ListView2.HideSelection = False
        ListView2.Location = New Point(9, 289)
        ListView2.Name = "ListView2"
        ListView2.Size = New Size(100, 121)
        ListView2.TabIndex = 55
        ListView2.UseCompatibleStateImageBehavior = False
        ListView2.View = View.Details
        '
        ' ColumnHeader4
        '
        ColumnHeader4.Text = "Profil:"
        ColumnHeader4.Width = 70
        '
        ' RadioButton14
        '
        RadioButton14.AutoSize = True
        RadioButton14.Location = New Point(121, 336)
        RadioButton14.Name = "RadioButton14"
        RadioButton14.Size = New Size(80, 17)
        RadioButton14.TabIndex = 54
        RadioButton14.TabStop = True
        RadioButton14.Text = "Narandasta"
        RadioButton14.UseVisualStyleBackColor = True
        '
        ' RadioButton13
        '
        RadioButton13.AutoSize = True
        RadioButton13.Location = New Point(181, 313)
        RadioButton13.Name = "RadioButton13"
        RadioButton13.Size = New Size(52, 17)
        RadioButton13.TabIndex = 53
        RadioButton13.TabStop = True
        RadioButton13.Text = "Plava"
        RadioButton13.UseVisualStyleBackColor = True
        '
        ' RadioButton12
        '
        RadioButton12.AutoSize = True
        RadioButton12.Location = New Point(121, 313)
        RadioButton12.Name = "RadioButton12"
        RadioButton12.Size = New Size(58, 17)
        RadioButton12.TabIndex = 52
        RadioButton12.TabStop = True
        RadioButton12.Text = "Zelena"
        RadioButton12.UseVisualStyleBackColor = True
        '
        ' CheckBox2
        '
        CheckBox2.AutoSize = True
        CheckBox2.Location = New Point(173, 161)
        CheckBox2.Name = "CheckBox2"
        CheckBox2.Size = New Size(67, 17)
        CheckBox2.TabIndex = 51
        CheckBox2.Text = "Vertikala"
        CheckBox2.UseVisualStyleBackColor = True
        '
        ' CheckBox1
        '
        CheckBox1.AutoSize = True
        CheckBox1.Location = New Point(11, 161)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(79, 17)
        CheckBox1.TabIndex = 50
        CheckBox1.Text = "Horizontala"
        CheckBox1.UseVisualStyleBackColor = True
        '
        ' Button45
        '
        Button45.Location = New Point(128, 74)
        Button45.Name = "Button45"
        Button45.Size = New Size(117, 23)
        Button45.TabIndex = 49
        Button45.Text = "Dupla racva 90°"
        Button45.UseVisualStyleBackColor = True
        '
        ' Button44
        '
        Button44.Location = New Point(6, 74)
        Button44.Name = "Button44"
        Button44.Size = New Size(116, 23)
        Button44.TabIndex = 48
        Button44.Text = "Dupla racva 45°"
        Button44.UseVisualStyleBackColor = True
        '
        ' Button43
        '
        Button43.Location = New Point(99, 104)
        Button43.Name = "Button43"
        Button43.Size = New Size(146, 23)
        Button43.TabIndex = 47
        Button43.Text = "Racva 45° + Luk45°"
        Button43.UseVisualStyleBackColor = True
        '
        ' Button42
        '
        Button42.Location = New Point(6, 104)
        Button42.Name = "Button42"
        Button42.Size = New Size(87, 23)
        Button42.TabIndex = 46
        Button42.Text = "Dva luka 45°"
        Button42.UseVisualStyleBackColor = True
        '
        ' Button41
        '
        Button41.Location = New Point(89, 45)
        Button41.Name = "Button41"
        Button41.Size = New Size(75, 23)
        Button41.TabIndex = 45
        Button41.Text = "Redukcija"
        Button41.UseVisualStyleBackColor = True
        '
        ' Button40
        '
        Button40.Location = New Point(172, 45)
        Button40.Name = "Button40"
        Button40.Size = New Size(73, 23)
        Button40.TabIndex = 44
        Button40.Text = "Racva 90°"
        Button40.UseVisualStyleBackColor = True
        '
        ' Button39
        '
        Button39.Location = New Point(6, 45)
        Button39.Name = "Button39"
        Button39.Size = New Size(75, 23)
        Button39.TabIndex = 43
        Button39.Text = "Luk 90°"
        Button39.UseVisualStyleBackColor = True
        '
        ' Button38
        '
        Button38.Image = My.Resources.Resources.flip_1
        Button38.Location = New Point(112, 253)
        Button38.Name = "Button38"
        Button38.Size = New Size(30, 30)
        Button38.TabIndex = 42
        Button38.UseVisualStyleBackColor = True
        '
        ' Button37
        '
        Button37.Image = My.Resources.Resources.flip_2
        Button37.Location = New Point(112, 184)
        Button37.Name = "Button37"
        Button37.Size = New Size(30, 30)
        Button37.TabIndex = 41
        Button37.UseVisualStyleBackColor = True
        '
        ' RadioButton11
        '
        RadioButton11.AutoSize = True
        RadioButton11.Location = New Point(180, 290)
        RadioButton11.Name = "RadioButton11"
        RadioButton11.Size = New Size(67, 17)
        RadioButton11.TabIndex = 1
        RadioButton11.TabStop = True
        RadioButton11.Text = "Magenta"
        RadioButton11.UseVisualStyleBackColor = True
        '
        ' PictureBox1
        '
        PictureBox1.BackColor = Color.White
        PictureBox1.BorderStyle = BorderStyle.Fixed3D
        PictureBox1.Location = New Point(9, 183)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(100, 100)
        PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox1.TabIndex = 36
        PictureBox1.TabStop = False
        '
        ' RadioButton10
        '
        RadioButton10.AutoSize = True
        RadioButton10.Location = New Point(121, 290)
        RadioButton10.Name = "RadioButton10"
        RadioButton10.Size = New Size(59, 17)
        RadioButton10.TabIndex = 0
        RadioButton10.TabStop = True
        RadioButton10.Text = "Crvena"
        RadioButton10.UseVisualStyleBackColor = True
        '
        ' PictureBox2
        '
        PictureBox2.BackColor = Color.Black
        PictureBox2.BorderStyle = BorderStyle.Fixed3D
        PictureBox2.Location = New Point(145, 184)
        PictureBox2.Name = "PictureBox2"
        PictureBox2.Size = New Size(100, 100)
        PictureBox2.SizeMode = PictureBoxSizeMode.StretchImage
        PictureBox2.TabIndex = 37
        PictureBox2.TabStop = False
        '
        ' CheckBox3
        '
        CheckBox3.AutoSize = True
        CheckBox3.Location = New Point(163, 50)
        CheckBox3.Name = "CheckBox3"
        CheckBox3.Size = New Size(40, 17)
        CheckBox3.TabIndex = 42
        CheckBox3.Text = "3D"
        CheckBox3.UseVisualStyleBackColor = True
        '
        ' ImageList1
        '
        ImageList1.ColorDepth = ColorDepth.Depth8Bit
        ImageList1.ImageSize = New Size(100, 100)
        ImageList1.TransparentColor = Color.Transparent
        '
        ' ImageList2
        '
        ImageList2.ColorDepth = ColorDepth.Depth8Bit
        ImageList2.ImageSize = New Size(100, 100)
        ImageList2.TransparentColor = Color.Transparent
        '
        ' Button33
        '
        Button33.Image = My.Resources.Resources.zoom1
        Button33.Location = New Point(245, 20)
        Button33.Name = "Button33"
        Button33.Size = New Size(18, 18)
        Button33.TabIndex = 34
        Button33.UseVisualStyleBackColor = True
        '
        ' Button24
        '
        Button24.Image = My.Resources.Resources.kopiraj_na_dr_slojeve
        Button24.Location = New Point(272, 357)
        Button24.Name = "Button24"
        Button24.Size = New Size(25, 25)
        Button24.TabIndex = 30
        Button24.UseVisualStyleBackColor = True
        '
        ' Button23
        '
        Button23.Image = My.Resources.Resources.kopiraj
        Button23.Location = New Point(272, 326)
        Button23.Name = "Button23"
        Button23.Size = New Size(25, 25)
        Button23.TabIndex = 29
        Button23.UseVisualStyleBackColor = True
        '
        ' Button22
        '
        Button22.Image = My.Resources.Resources.brisanje
        Button22.Location = New Point(272, 419)
        Button22.Name = "Button22"
        Button22.Size = New Size(25, 25)
        Button22.TabIndex = 28
        Button22.UseVisualStyleBackColor = True
        '
        ' Button21
        '
        Button21.Image = My.Resources.Resources.micanje
        Button21.Location = New Point(272, 388)
        Button21.Name = "Button21"
        Button21.Size = New Size(25, 25)
        Button21.TabIndex = 27
        Button21.UseVisualStyleBackColor = True
        '
        ' Button20
        '
        Button20.Image = My.Resources.Resources.tekst_u
        Button20.Location = New Point(272, 295)
        Button20.Name = "Button20"
        Button20.Size = New Size(25, 25)
        Button20.TabIndex = 26
        Button20.UseVisualStyleBackColor = True
        '
        ' Button19
        '
        Button19.Image = My.Resources.Resources.tekst_v
        Button19.Location = New Point(272, 263)
        Button19.Name = "Button19"
        Button19.Size = New Size(25, 25)
        Button19.TabIndex = 25
        Button19.UseVisualStyleBackColor = True
        '
        ' Button18
        '
        Button18.Image = My.Resources.Resources.izvjestaj1
        Button18.Location = New Point(272, 513)
        Button18.Name = "Button18"
        Button18.Size = New Size(25, 25)
        Button18.TabIndex = 19
        Button18.UseVisualStyleBackColor = True
        '
        ' Button17
        '
        Button17.Image = My.Resources.Resources.izvjestaj
        Button17.Location = New Point(272, 482)
        Button17.Name = "Button17"
        Button17.Size = New Size(25, 25)
        Button17.TabIndex = 18
        Button17.UseVisualStyleBackColor = True
        '
        ' Button16
        '
        Button16.Image = My.Resources.Resources.odabir
        Button16.Location = New Point(272, 450)
        Button16.Name = "Button16"
        Button16.Size = New Size(25, 25)
        Button16.TabIndex = 17
        Button16.UseVisualStyleBackColor = True
        '
        ' Button15
        '
        Button15.Image = My.Resources.Resources.shema
        Button15.Location = New Point(272, 232)
        Button15.Name = "Button15"
        Button15.Size = New Size(25, 25)
        Button15.TabIndex = 16
        Button15.UseVisualStyleBackColor = True
        '
        ' Button14
        '
        Button14.Image = My.Resources.Resources.postavke
        Button14.Location = New Point(272, 201)
        Button14.Name = "Button14"
        Button14.Size = New Size(25, 25)
        Button14.TabIndex = 15
        Button14.UseVisualStyleBackColor = True
        '
        ' Button13
        '
        Button13.Image = My.Resources.Resources.vgrupa
        Button13.Location = New Point(272, 170)
        Button13.Name = "Button13"
        Button13.Size = New Size(25, 25)
        Button13.TabIndex = 14
        Button13.UseVisualStyleBackColor = True
        '
        ' Button12
        '
        Button12.Image = My.Resources.Resources.odvod
        Button12.Location = New Point(272, 138)
        Button12.Name = "Button12"
        Button12.Size = New Size(25, 25)
        Button12.TabIndex = 13
        Button12.UseVisualStyleBackColor = True
        '
        ' Button11
        '
        Button11.Image = My.Resources.Resources.objekt
        Button11.Location = New Point(272, 107)
        Button11.Name = "Button11"
        Button11.Size = New Size(25, 25)
        Button11.TabIndex = 12
        Button11.UseVisualStyleBackColor = True
        '
        ' Button10
        '
        Button10.Image = My.Resources.Resources.cijev
        Button10.Location = New Point(272, 76)
        Button10.Name = "Button10"
        Button10.Size = New Size(25, 25)
        Button10.TabIndex = 11
        Button10.UseVisualStyleBackColor = True
        '
        ' Button9
        '
        Button9.Image = My.Resources.Resources.linija
        Button9.Location = New Point(272, 45)
        Button9.Name = "Button9"
        Button9.Size = New Size(25, 25)
        Button9.TabIndex = 10
        Button9.UseVisualStyleBackColor = True
        '
        ' Button8
        '
        Button8.Image = My.Resources.Resources.postavke1
        Button8.Location = New Point(272, 14)
        Button8.Name = "Button8"
        Button8.Size = New Size(25, 25)
        Button8.TabIndex = 9
        Button8.UseVisualStyleBackColor = True
        '
        ' Button7
        '
        Button7.Image = My.Resources.Resources.reg
        Button7.Location = New Point(238, 45)
        Button7.Name = "Button7"
        Button7.Size = New Size(25, 25)
        Button7.TabIndex = 8
        Button7.UseVisualStyleBackColor = True
        '
        ' Button6
        '
        Button6.Image = My.Resources.Resources.refresh
        Button6.Location = New Point(208, 45)
        Button6.Name = "Button6"
        Button6.Size = New Size(25, 25)
        Button6.TabIndex = 7
        Button6.UseVisualStyleBackColor = True
        '
        ' Button5
        '
        Button5.Image = My.Resources.Resources.obrisinivo
        Button5.Location = New Point(130, 44)
        Button5.Name = "Button5"
        Button5.Size = New Size(25, 25)
        Button5.TabIndex = 5
        Button5.UseVisualStyleBackColor = True
        '
        ' Button4
        '
        Button4.Image = My.Resources.Resources.down
        Button4.Location = New Point(99, 44)
        Button4.Name = "Button4"
        Button4.Size = New Size(25, 25)
        Button4.TabIndex = 4
        Button4.UseVisualStyleBackColor = True
        '
        ' Button3
        '
        Button3.Image = My.Resources.Resources.up
        Button3.Location = New Point(68, 44)
        Button3.Name = "Button3"
        Button3.Size = New Size(25, 25)
        Button3.TabIndex = 3
        Button3.UseVisualStyleBackColor = True
        '
        ' Button2
        '
        Button2.Image = My.Resources.Resources.izmjeninivo
        Button2.Location = New Point(37, 44)
        Button2.Name = "Button2"
        Button2.Size = New Size(25, 25)
        Button2.TabIndex = 2
        Button2.UseVisualStyleBackColor = True
        '
        ' Button1
        '
        Button1.Image = My.Resources.Resources.novinivo
        Button1.Location = New Point(6, 44)
        Button1.Name = "Button1"
        Button1.Size = New Size(25, 25)
        Button1.TabIndex = 1
        Button1.UseVisualStyleBackColor = True
        '
        ' GroupBox5
        '
        GroupBox5.Controls.Add(Label13)
        GroupBox5.Controls.Add(NumericUpDown5)
        GroupBox5.Controls.Add(Label12)
        GroupBox5.Location = New Point(68, 3)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Size = New Size(140, 36)
        GroupBox5.TabIndex = 43
        GroupBox5.TabStop = False
        GroupBox5.Visible = False
        '
        ' Label13
        '
        Label13.AutoSize = True
        Label13.Location = New Point(117, 15)
        Label13.Name = "Label13"
        Label13.Size = New Size(15, 13)
        Label13.TabIndex = 44
        Label13.Text = "%"
        '
        ' NumericUpDown5
        '
        NumericUpDown5.DecimalPlaces = 1
        NumericUpDown5.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        NumericUpDown5.Location = New Point(67, 11)
        NumericUpDown5.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        NumericUpDown5.Minimum = New Decimal(New Integer() {5, 0, 0, Integer.MinValue})
        NumericUpDown5.Name = "NumericUpDown5"
        NumericUpDown5.Size = New Size(43, 20)
        NumericUpDown5.TabIndex = 44
        NumericUpDown5.Value = New Decimal(New Integer() {15, 0, 0, 65536})
        '
        ' Label12
        '
        Label12.AutoSize = True
        Label12.Location = New Point(3, 15)
        Label12.Name = "Label12"
        Label12.Size = New Size(56, 13)
        Label12.TabIndex = 0
        Label12.Text = "Pad cijevi:"
        '
        ' Paleta1
        '
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(GroupBox5)
        Controls.Add(CheckBox3)
        Controls.Add(GroupBox4)
        Controls.Add(GroupBox3)
        Controls.Add(Label7)
        Controls.Add(Button33)
        Controls.Add(GroupBox2)
        Controls.Add(Button24)
        Controls.Add(Button23)
        Controls.Add(Button22)
        Controls.Add(Button21)
        Controls.Add(Button20)
        Controls.Add(Button19)
        Controls.Add(GroupBox1)
        Controls.Add(Button18)
        Controls.Add(Button17)
        Controls.Add(Button16)
        Controls.Add(Button15)
        Controls.Add(Button14)
        Controls.Add(Button13)
        Controls.Add(Button12)
        Controls.Add(Button11)
        Controls.Add(Button10)
        Controls.Add(Button9)
        Controls.Add(Button8)
        Controls.Add(Button7)
        Controls.Add(Button6)
        Controls.Add(Button5)
        Controls.Add(ListView1)
        Controls.Add(Button4)
        Controls.Add(Button3)
        Controls.Add(Button2)
        Controls.Add(Button1)
        Controls.Add(Label1)
        MaximumSize = New Size(310, 900)
        MinimumSize = New Size(310, 900)
        Name = "Paleta1"
        Size = New Size(310, 900)
        ContextMenuStrip1.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        CType(NumericUpDown1, ComponentModel.ISupportInitialize).EndInit()
        CType(NumericUpDown2, ComponentModel.ISupportInitialize).EndInit()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        CType(NumericUpDown3, ComponentModel.ISupportInitialize).EndInit()
        GroupBox3.ResumeLayout(False)
        GroupBox3.PerformLayout()
        GroupBox4.ResumeLayout(False)
        GroupBox4.PerformLayout()
        CType(NumericUpDown4, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox2, ComponentModel.ISupportInitialize).EndInit()
        GroupBox5.ResumeLayout(False)
        GroupBox5.PerformLayout()
        CType(NumericUpDown5, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
