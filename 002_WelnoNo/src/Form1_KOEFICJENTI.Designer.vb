<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1_KOEFICJENTI
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown5 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown6 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown7 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown8 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown9 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown10 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown11 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown12 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown13 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown14 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown15 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown16 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown17 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown18 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown19 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown20 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown21 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown22 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown23 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown24 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown25 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown26 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown27 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown28 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown29 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown30 = New System.Windows.Forms.NumericUpDown()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(12, 440)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 50)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Zatvori"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(258, 440)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(150, 50)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Potvrdi"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Label1.Location = New System.Drawing.Point(12, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(180, 22)
        Me.Label1.Text = "WC ŠKOLJKA:"
        Me.Label2.Location = New System.Drawing.Point(12, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(180, 22)
        Me.Label2.Text = "PISOAR:"
        Me.Label3.Location = New System.Drawing.Point(12, 92)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(180, 22)
        Me.Label3.Text = "BIDE:"
        Me.Label4.Location = New System.Drawing.Point(12, 118)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(180, 22)
        Me.Label4.Text = "TUŠ KADA:"
        Me.Label5.Location = New System.Drawing.Point(12, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(180, 22)
        Me.Label5.Text = "LEŽEĆA KADA:"
        Me.Label6.Location = New System.Drawing.Point(12, 170)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(180, 22)
        Me.Label6.Text = "JAKUZZI:"
        Me.Label7.Location = New System.Drawing.Point(12, 196)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(180, 22)
        Me.Label7.Text = "UMIVAONIK:"
        Me.Label8.Location = New System.Drawing.Point(12, 222)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(180, 22)
        Me.Label8.Text = "REŠETKA:"
        Me.Label9.Location = New System.Drawing.Point(12, 248)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(180, 22)
        Me.Label9.Text = "PERILICA RUBLJA:"
        Me.Label10.Location = New System.Drawing.Point(12, 274)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(180, 22)
        Me.Label10.Text = "PERILICA SUĐA:"
        Me.Label11.Location = New System.Drawing.Point(12, 300)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(180, 22)
        Me.Label11.Text = "SUDOPER:"
        Me.Label12.Location = New System.Drawing.Point(12, 326)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(180, 22)
        Me.Label12.Text = "TROCCADERO:"
        Me.Label13.Location = New System.Drawing.Point(12, 352)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(180, 22)
        Me.Label13.Text = "KANALICA:"
        Me.Label14.Location = New System.Drawing.Point(12, 378)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(180, 22)
        Me.Label14.Text = "KONDENZAT:"
        Me.Label15.Location = New System.Drawing.Point(12, 404)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(180, 22)
        Me.Label15.Text = "OBORINSKI ODVOD:"
        Me.Label16.Location = New System.Drawing.Point(200, 12)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(90, 22)
        Me.Label16.Text = "Ke"
        Me.Label17.Location = New System.Drawing.Point(300, 12)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(90, 22)
        Me.Label17.Text = "Qo [l/s]"
        Me.NumericUpDown1.DecimalPlaces = 2
        Me.NumericUpDown1.Location = New System.Drawing.Point(200, 38)
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown2.DecimalPlaces = 2
        Me.NumericUpDown2.Location = New System.Drawing.Point(200, 64)
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown3.DecimalPlaces = 2
        Me.NumericUpDown3.Location = New System.Drawing.Point(200, 90)
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown4.DecimalPlaces = 2
        Me.NumericUpDown4.Location = New System.Drawing.Point(200, 116)
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown5.DecimalPlaces = 2
        Me.NumericUpDown5.Location = New System.Drawing.Point(200, 142)
        Me.NumericUpDown5.Name = "NumericUpDown5"
        Me.NumericUpDown5.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown6.DecimalPlaces = 2
        Me.NumericUpDown6.Location = New System.Drawing.Point(200, 168)
        Me.NumericUpDown6.Name = "NumericUpDown6"
        Me.NumericUpDown6.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown7.DecimalPlaces = 2
        Me.NumericUpDown7.Location = New System.Drawing.Point(200, 194)
        Me.NumericUpDown7.Name = "NumericUpDown7"
        Me.NumericUpDown7.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown8.DecimalPlaces = 2
        Me.NumericUpDown8.Location = New System.Drawing.Point(200, 220)
        Me.NumericUpDown8.Name = "NumericUpDown8"
        Me.NumericUpDown8.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown9.DecimalPlaces = 2
        Me.NumericUpDown9.Location = New System.Drawing.Point(200, 246)
        Me.NumericUpDown9.Name = "NumericUpDown9"
        Me.NumericUpDown9.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown10.DecimalPlaces = 2
        Me.NumericUpDown10.Location = New System.Drawing.Point(200, 272)
        Me.NumericUpDown10.Name = "NumericUpDown10"
        Me.NumericUpDown10.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown11.DecimalPlaces = 2
        Me.NumericUpDown11.Location = New System.Drawing.Point(200, 298)
        Me.NumericUpDown11.Name = "NumericUpDown11"
        Me.NumericUpDown11.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown12.DecimalPlaces = 2
        Me.NumericUpDown12.Location = New System.Drawing.Point(200, 324)
        Me.NumericUpDown12.Name = "NumericUpDown12"
        Me.NumericUpDown12.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown13.DecimalPlaces = 2
        Me.NumericUpDown13.Location = New System.Drawing.Point(200, 350)
        Me.NumericUpDown13.Name = "NumericUpDown13"
        Me.NumericUpDown13.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown14.DecimalPlaces = 2
        Me.NumericUpDown14.Location = New System.Drawing.Point(200, 376)
        Me.NumericUpDown14.Name = "NumericUpDown14"
        Me.NumericUpDown14.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown15.DecimalPlaces = 2
        Me.NumericUpDown15.Location = New System.Drawing.Point(200, 402)
        Me.NumericUpDown15.Name = "NumericUpDown15"
        Me.NumericUpDown15.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown16.DecimalPlaces = 2
        Me.NumericUpDown16.Location = New System.Drawing.Point(300, 38)
        Me.NumericUpDown16.Name = "NumericUpDown16"
        Me.NumericUpDown16.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown17.DecimalPlaces = 2
        Me.NumericUpDown17.Location = New System.Drawing.Point(300, 64)
        Me.NumericUpDown17.Name = "NumericUpDown17"
        Me.NumericUpDown17.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown18.DecimalPlaces = 2
        Me.NumericUpDown18.Location = New System.Drawing.Point(300, 90)
        Me.NumericUpDown18.Name = "NumericUpDown18"
        Me.NumericUpDown18.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown19.DecimalPlaces = 2
        Me.NumericUpDown19.Location = New System.Drawing.Point(300, 116)
        Me.NumericUpDown19.Name = "NumericUpDown19"
        Me.NumericUpDown19.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown20.DecimalPlaces = 2
        Me.NumericUpDown20.Location = New System.Drawing.Point(300, 142)
        Me.NumericUpDown20.Name = "NumericUpDown20"
        Me.NumericUpDown20.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown21.DecimalPlaces = 2
        Me.NumericUpDown21.Location = New System.Drawing.Point(300, 168)
        Me.NumericUpDown21.Name = "NumericUpDown21"
        Me.NumericUpDown21.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown22.DecimalPlaces = 2
        Me.NumericUpDown22.Location = New System.Drawing.Point(300, 194)
        Me.NumericUpDown22.Name = "NumericUpDown22"
        Me.NumericUpDown22.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown23.DecimalPlaces = 2
        Me.NumericUpDown23.Location = New System.Drawing.Point(300, 220)
        Me.NumericUpDown23.Name = "NumericUpDown23"
        Me.NumericUpDown23.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown24.DecimalPlaces = 2
        Me.NumericUpDown24.Location = New System.Drawing.Point(300, 246)
        Me.NumericUpDown24.Name = "NumericUpDown24"
        Me.NumericUpDown24.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown25.DecimalPlaces = 2
        Me.NumericUpDown25.Location = New System.Drawing.Point(300, 272)
        Me.NumericUpDown25.Name = "NumericUpDown25"
        Me.NumericUpDown25.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown26.DecimalPlaces = 2
        Me.NumericUpDown26.Location = New System.Drawing.Point(300, 298)
        Me.NumericUpDown26.Name = "NumericUpDown26"
        Me.NumericUpDown26.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown27.DecimalPlaces = 2
        Me.NumericUpDown27.Location = New System.Drawing.Point(300, 324)
        Me.NumericUpDown27.Name = "NumericUpDown27"
        Me.NumericUpDown27.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown28.DecimalPlaces = 2
        Me.NumericUpDown28.Location = New System.Drawing.Point(300, 350)
        Me.NumericUpDown28.Name = "NumericUpDown28"
        Me.NumericUpDown28.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown29.DecimalPlaces = 2
        Me.NumericUpDown29.Location = New System.Drawing.Point(300, 376)
        Me.NumericUpDown29.Name = "NumericUpDown29"
        Me.NumericUpDown29.Size = New System.Drawing.Size(90, 22)
        Me.NumericUpDown30.DecimalPlaces = 2
        Me.NumericUpDown30.Location = New System.Drawing.Point(300, 402)
        Me.NumericUpDown30.Name = "NumericUpDown30"
        Me.NumericUpDown30.Size = New System.Drawing.Size(90, 22)
        '
        'Form1_KOEFICJENTI
        '
        Me.ClientSize = New System.Drawing.Size(420, 502)
        Me.Controls.Add(Me.NumericUpDown30)
        Me.Controls.Add(Me.NumericUpDown29)
        Me.Controls.Add(Me.NumericUpDown28)
        Me.Controls.Add(Me.NumericUpDown27)
        Me.Controls.Add(Me.NumericUpDown26)
        Me.Controls.Add(Me.NumericUpDown25)
        Me.Controls.Add(Me.NumericUpDown24)
        Me.Controls.Add(Me.NumericUpDown23)
        Me.Controls.Add(Me.NumericUpDown22)
        Me.Controls.Add(Me.NumericUpDown21)
        Me.Controls.Add(Me.NumericUpDown20)
        Me.Controls.Add(Me.NumericUpDown19)
        Me.Controls.Add(Me.NumericUpDown18)
        Me.Controls.Add(Me.NumericUpDown17)
        Me.Controls.Add(Me.NumericUpDown16)
        Me.Controls.Add(Me.NumericUpDown15)
        Me.Controls.Add(Me.NumericUpDown14)
        Me.Controls.Add(Me.NumericUpDown13)
        Me.Controls.Add(Me.NumericUpDown12)
        Me.Controls.Add(Me.NumericUpDown11)
        Me.Controls.Add(Me.NumericUpDown10)
        Me.Controls.Add(Me.NumericUpDown9)
        Me.Controls.Add(Me.NumericUpDown8)
        Me.Controls.Add(Me.NumericUpDown7)
        Me.Controls.Add(Me.NumericUpDown6)
        Me.Controls.Add(Me.NumericUpDown5)
        Me.Controls.Add(Me.NumericUpDown4)
        Me.Controls.Add(Me.NumericUpDown3)
        Me.Controls.Add(Me.NumericUpDown2)
        Me.Controls.Add(Me.NumericUpDown1)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "Form1_KOEFICJENTI"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "KOEFICJENTI PRORAČUNA - SAMING"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown5 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown6 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown7 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown8 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown9 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown10 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown11 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown12 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown13 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown14 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown15 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown16 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown17 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown18 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown19 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown20 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown21 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown22 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown23 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown24 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown25 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown26 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown27 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown28 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown29 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown30 As System.Windows.Forms.NumericUpDown
End Class
