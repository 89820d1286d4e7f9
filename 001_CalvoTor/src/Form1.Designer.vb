<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.Button4)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.Button6)
        Me.GroupBox3.Controls.Add(Me.Button7)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(130, 262)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(10, 20)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(110, 30)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "elbow45"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(10, 53)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(110, 30)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "relbow45"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(10, 86)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(110, 30)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "elbow90"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(10, 119)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(110, 30)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "relbow90"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(10, 152)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(110, 30)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "branche45"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(10, 185)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(110, 30)
        Me.Button6.TabIndex = 5
        Me.Button6.Text = "rbranche45"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(10, 218)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(110, 30)
        Me.Button7.TabIndex = 6
        Me.Button7.Text = "branche90"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button8)
        Me.GroupBox4.Controls.Add(Me.Button9)
        Me.GroupBox4.Controls.Add(Me.Button10)
        Me.GroupBox4.Controls.Add(Me.Button11)
        Me.GroupBox4.Controls.Add(Me.Button12)
        Me.GroupBox4.Controls.Add(Me.Button13)
        Me.GroupBox4.Controls.Add(Me.Button14)
        Me.GroupBox4.Location = New System.Drawing.Point(147, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(130, 262)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(10, 20)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(110, 30)
        Me.Button8.TabIndex = 0
        Me.Button8.Text = "rbranche90"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(10, 53)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(110, 30)
        Me.Button9.TabIndex = 1
        Me.Button9.Text = "rc1"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(10, 86)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(110, 30)
        Me.Button10.TabIndex = 2
        Me.Button10.Text = "rc2"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(10, 119)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(110, 30)
        Me.Button11.TabIndex = 3
        Me.Button11.Text = "sifon"
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(10, 152)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(110, 30)
        Me.Button12.TabIndex = 4
        Me.Button12.Text = "sifon1"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(10, 185)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(110, 30)
        Me.Button13.TabIndex = 5
        Me.Button13.Text = "sifon2"
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(10, 218)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(110, 30)
        Me.Button14.TabIndex = 6
        Me.Button14.Text = "sifon3"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Button15)
        Me.GroupBox5.Controls.Add(Me.Button16)
        Me.GroupBox5.Controls.Add(Me.Button17)
        Me.GroupBox5.Controls.Add(Me.Button18)
        Me.GroupBox5.Controls.Add(Me.Button19)
        Me.GroupBox5.Controls.Add(Me.Button20)
        Me.GroupBox5.Controls.Add(Me.Button21)
        Me.GroupBox5.Location = New System.Drawing.Point(282, 12)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(130, 262)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(10, 20)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(110, 30)
        Me.Button15.TabIndex = 0
        Me.Button15.Text = "sifon4"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(10, 53)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(110, 30)
        Me.Button16.TabIndex = 1
        Me.Button16.Text = "reduction"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(10, 86)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(110, 30)
        Me.Button17.TabIndex = 2
        Me.Button17.Text = "dxelbow45"
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(10, 119)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(110, 30)
        Me.Button18.TabIndex = 3
        Me.Button18.Text = "dxelbow451"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(10, 152)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(110, 30)
        Me.Button19.TabIndex = 4
        Me.Button19.Text = "brancheelbow"
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(10, 185)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(110, 30)
        Me.Button20.TabIndex = 5
        Me.Button20.Text = "brancheelbow_1"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(10, 218)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(110, 30)
        Me.Button21.TabIndex = 6
        Me.Button21.Text = "dbranche45"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Button22)
        Me.GroupBox6.Controls.Add(Me.Button25)
        Me.GroupBox6.Controls.Add(Me.Button26)
        Me.GroupBox6.Controls.Add(Me.Button28)
        Me.GroupBox6.Controls.Add(Me.Button30)
        Me.GroupBox6.Location = New System.Drawing.Point(417, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(130, 262)
        Me.GroupBox6.TabIndex = 3
        Me.GroupBox6.TabStop = False
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(10, 20)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(110, 30)
        Me.Button22.TabIndex = 0
        Me.Button22.Text = "dbranche90"
        '
        'Button25
        '
        Me.Button25.Location = New System.Drawing.Point(10, 53)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(110, 30)
        Me.Button25.TabIndex = 1
        Me.Button25.Text = "rotb"
        '
        'Button26
        '
        Me.Button26.Location = New System.Drawing.Point(10, 86)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(110, 30)
        Me.Button26.TabIndex = 2
        Me.Button26.Text = "revizija"
        '
        'Button28
        '
        Me.Button28.Location = New System.Drawing.Point(10, 119)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(110, 30)
        Me.Button28.TabIndex = 3
        Me.Button28.Text = "Kut iz linije"
        '
        'Button30
        '
        Me.Button30.Location = New System.Drawing.Point(10, 152)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(110, 30)
        Me.Button30.TabIndex = 4
        Me.Button30.Text = "vc"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Controls.Add(Me.PictureBox2)
        Me.GroupBox2.Controls.Add(Me.PictureBox3)
        Me.GroupBox2.Controls.Add(Me.PictureBox4)
        Me.GroupBox2.Controls.Add(Me.PictureBox5)
        Me.GroupBox2.Controls.Add(Me.PictureBox6)
        Me.GroupBox2.Controls.Add(Me.PictureBox7)
        Me.GroupBox2.Controls.Add(Me.PictureBox8)
        Me.GroupBox2.Controls.Add(Me.Button23)
        Me.GroupBox2.Location = New System.Drawing.Point(552, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(255, 262)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Kut zaokreta: 0°"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(170, 100)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(170, 20)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox2.TabIndex = 1
        Me.PictureBox2.TabStop = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(90, 20)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox3.TabIndex = 2
        Me.PictureBox3.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(10, 20)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox4.TabIndex = 3
        Me.PictureBox4.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Location = New System.Drawing.Point(10, 100)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox5.TabIndex = 4
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Location = New System.Drawing.Point(10, 180)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox6.TabIndex = 5
        Me.PictureBox6.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Location = New System.Drawing.Point(90, 180)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox7.TabIndex = 6
        Me.PictureBox7.TabStop = False
        '
        'PictureBox8
        '
        Me.PictureBox8.Location = New System.Drawing.Point(170, 180)
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.Size = New System.Drawing.Size(75, 75)
        Me.PictureBox8.TabIndex = 7
        Me.PictureBox8.TabStop = False
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(90, 100)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(75, 75)
        Me.Button23.TabIndex = 8
        Me.Button23.Text = "0°"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton3)
        Me.GroupBox1.Controls.Add(Me.RadioButton4)
        Me.GroupBox1.Controls.Add(Me.RadioButton5)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 280)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 50)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(70, 24)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "R"
        Me.RadioButton1.Checked = True
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(85, 20)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(70, 24)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "M"
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(160, 20)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(70, 24)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "G"
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(235, 20)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(70, 24)
        Me.RadioButton4.TabIndex = 3
        Me.RadioButton4.Text = "B"
        '
        'RadioButton5
        '
        Me.RadioButton5.Location = New System.Drawing.Point(310, 20)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(70, 24)
        Me.RadioButton5.TabIndex = 4
        Me.RadioButton5.Text = "O"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(420, 300)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 20)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(505, 300)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 20)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(590, 300)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 20)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = ""
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(682, 280)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(125, 50)
        Me.Button24.TabIndex = 9
        Me.Button24.Text = "Zatvori"
        '
        'ImageList1
        '
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "elbow45.png")
        Me.ImageList2.Images.SetKeyName(1, "relbow45.png")
        Me.ImageList2.Images.SetKeyName(2, "elbow90.png")
        Me.ImageList2.Images.SetKeyName(3, "relbow90.png")
        Me.ImageList2.Images.SetKeyName(4, "branche45.png")
        Me.ImageList2.Images.SetKeyName(5, "rbranche45.png")
        Me.ImageList2.Images.SetKeyName(6, "branche90.png")
        Me.ImageList2.Images.SetKeyName(7, "rbranche90.png")
        Me.ImageList2.Images.SetKeyName(8, "rc1.png")
        Me.ImageList2.Images.SetKeyName(9, "rc2.png")
        Me.ImageList2.Images.SetKeyName(10, "sifon.png")
        Me.ImageList2.Images.SetKeyName(11, "sifon1.png")
        Me.ImageList2.Images.SetKeyName(12, "sifon2.png")
        Me.ImageList2.Images.SetKeyName(13, "sifon3.png")
        Me.ImageList2.Images.SetKeyName(14, "sifon4.png")
        Me.ImageList2.Images.SetKeyName(15, "reduction.png")
        Me.ImageList2.Images.SetKeyName(16, "dxelbow45.png")
        Me.ImageList2.Images.SetKeyName(17, "dxelbow451.png")
        Me.ImageList2.Images.SetKeyName(18, "brancheelbow.png")
        Me.ImageList2.Images.SetKeyName(19, "brancheelbow_1.png")
        Me.ImageList2.Images.SetKeyName(20, "dbranche45.png")
        Me.ImageList2.Images.SetKeyName(21, "dbranche90.png")
        Me.ImageList2.Images.SetKeyName(22, "rotb.png")
        Me.ImageList2.Images.SetKeyName(23, "revizija.png")
        Me.ImageList2.Images.SetKeyName(24, "vc.png")
        Me.ImageList2.Images.SetKeyName(25, "rt.png")
        Me.ImageList2.Images.SetKeyName(26, "rg.png")
        Me.ImageList2.Images.SetKeyName(27, "kapa.png")
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(819, 340)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button24)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "ISS objekti"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents PictureBox4 As PictureBox
    Friend WithEvents PictureBox5 As PictureBox
    Friend WithEvents PictureBox6 As PictureBox
    Friend WithEvents PictureBox7 As PictureBox
    Friend WithEvents PictureBox8 As PictureBox
    Friend WithEvents Button11 As Button
    Friend WithEvents Button12 As Button
    Friend WithEvents Button13 As Button
    Friend WithEvents Button14 As Button
    Friend WithEvents Button15 As Button
    Friend WithEvents Button16 As Button
    Friend WithEvents Button17 As Button
    Friend WithEvents Button18 As Button
    Friend WithEvents Button19 As Button
    Friend WithEvents Button20 As Button
    Friend WithEvents Button21 As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Button23 As Button
    Friend WithEvents Button22 As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents Button24 As Button
    Friend WithEvents Button25 As Button
    Friend WithEvents Button26 As Button
    Friend WithEvents ImageList2 As ImageList
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Button28 As Button
    Friend WithEvents Button30 As Button
End Class
