Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the user rotation to zero and redraws the preview for the current fitting. The angle
    ''' is reset even when strObjekat matches none of the names below; in that case the preview is
    ''' left as it is.
    ''' </summary>
    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        ' Both angle fields are zeroed together. The three direction handlers add kut_zaokreta to
        ' their base angle, so after this reset the next click uses the bare base angle, for
        ' example 1.57079633 for PictureBox3.
        kut_zaokreta = 0
        kut_stupnjevi = 0
        ' The caption is written as a literal rather than built from kut_stupnjevi, so it must be
        ' kept matching the value set just above if the reset value ever changes.
        GroupBox2.Text = "Kut zaokreta: 0°"

        ' Each check is a separate If, not ElseIf, but all the names differ, so for any value of
        ' strObjekat at most one preview call runs. The first sixteen names, elbow45 through
        ' reduction, map to indexes 0 to 15 in the order they are checked.
        If strObjekat = "elbow45" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(0))
        End If
        If strObjekat = "relbow45" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(1))
        End If
        If strObjekat = "elbow90" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(2))
        End If
        If strObjekat = "relbow90" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(3))
        End If
        If strObjekat = "branche45" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(4))
        End If
        If strObjekat = "rbranche45" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(5))
        End If
        If strObjekat = "branche90" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(6))
        End If
        If strObjekat = "rbranche90" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(7))
        End If
        ' rc1 and rc2 take images 8 and 9, directly after the four branch images 4 to 7.
        If strObjekat = "rc1" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(8))
        End If
        If strObjekat = "rc2" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(9))
        End If
        ' The five trap names use images 10 to 14. They are also the only names that the direction
        ' handlers draw at once instead of opening a dialog.
        If strObjekat = "sifon" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(10))
        End If
        If strObjekat = "sifon1" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(11))
        End If
        If strObjekat = "sifon2" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(12))
        End If
        If strObjekat = "sifon3" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(13))
        End If
        If strObjekat = "sifon4" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(14))
        End If
        ' reduction is the last name whose image index equals its position in this list of checks.
        If strObjekat = "reduction" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(15))
        End If
        If strObjekat = "dbranche45" Then
            ' Image indexes do not follow the order of these checks. dbranche45 and dbranche90 use
            ' 20 and 21, dxelbow45 to brancheelbow_1 use 16 to 19, and revizija uses 23. Inserting
            ' an image into ImageList2 shifts every later index used here.
            rotacija_bokseva(Me.ImageList2.Images.Item(20))
        End If
        If strObjekat = "dbranche90" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(21))
        End If
        If strObjekat = "dxelbow45" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(16))
        End If
        If strObjekat = "dxelbow451" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(17))
        End If
        If strObjekat = "brancheelbow" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(18))
        End If
        If strObjekat = "brancheelbow_1" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(19))
        End If
        ' rotb takes 22, between dbranche90 at 21 and revizija at 23, although both rotb and
        ' revizija are checked after the names that use 16 to 21.
        If strObjekat = "rotb" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(22))
        End If
        If strObjekat = "vc" Then
            ' vc and kapa use rotacija_bokseva1 rather than rotacija_bokseva. Keep this when
            ' adding fittings that share their preview style.
            rotacija_bokseva1(Me.ImageList2.Images.Item(24))
        End If
        ' rt and rg use 25 and 26, after vc at 24, so the indexes 22 to 27 alternate between the
        ' two preview methods.
        If strObjekat = "rt" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(25))
        End If
        If strObjekat = "rg" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(26))
        End If
        If strObjekat = "revizija" Then
            rotacija_bokseva(Me.ImageList2.Images.Item(23))
        End If
        ' The highest index used here is 27, so ImageList2 must hold at least 28 images for kapa
        ' to get its preview.
        If strObjekat = "kapa" Then
            rotacija_bokseva1(Me.ImageList2.Images.Item(27))
        End If
    End Sub

    ''' <summary>
    ''' Direction button with a base angle of 1.57079633, which is pi/2 radians (90°). kut_zaokreta
    ''' is added as is, so it must be in radians too. For example, kut_zaokreta = 0.5 gives rotacija
    ''' = 2.07079633.
    ''' </summary>
    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click, PictureBox1.Click, PictureBox2.Click
        ' rotacija and strTocka are set before any branch runs, so every trap call and dialog
        ' below sees the values for this click. PictureBox1 and PictureBox2 are the 0° and 45°
        ' directions.
        rotacija = If(sender Is PictureBox1, 0, If(sender Is PictureBox2, 0.78539816#, 1.57079633)) + kut_zaokreta
        ' Default insertion point if no radio button is checked. The checks below run in order, so
        ' if more than one were checked, the last one wins.
        strTocka = "R"

        ' frm is disabled before the fitting is chosen. In this method only the trap branches
        ' enable it again.
        frm.Enabled = False

        ' By this point rotacija is fixed for the whole click. For example, PictureBox2 with
        ' kut_zaokreta = 0.5 stores 0.78539816 + 0.5 = 1.28539816, and no later step changes it.
        If Me.RadioButton1.Checked = True Then
            strTocka = "R"
        End If
        If Me.RadioButton2.Checked = True Then
            strTocka = "M"
        End If
        If Me.RadioButton3.Checked = True Then
            strTocka = "G"
        End If
        If Me.RadioButton4.Checked = True Then
            strTocka = "B"
        End If
        ' After this check strTocka holds one of R, M, G, B or O. It keeps that value in the field
        ' after the handler returns.
        If Me.RadioButton5.Checked = True Then
            strTocka = "O"
        End If

        ' Traps are drawn at once with fixed DN 50 and 90, 90, without a dimensions dialog. This
        ' panel is hidden before the drawing call runs.
        If strObjekat = "sifon" Then
            ' The trap path opens no dialog, so frm is enabled again here. In the dialog branches
            ' below it stays disabled when this handler returns.
            frm.Enabled = True
            ' Hide keeps this form instance and its controls, so the radio buttons keep their
            ' state if the same instance is shown again.
            Me.Hide()
            ' kf1 is set to 1.08 before every trap call in all three direction handlers.
            kf1 = 1.08
            ' Sifon receives the size string, the two fixed numbers, the angle computed above, the
            ' point letter and strLejer. This handler never sets strLejer, so it is passed with
            ' whatever value the field already holds.
            Call Sifon("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon1" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            ' Sifon1 to Sifon4 take exactly the same argument list as Sifon. Only the called
            ' routine differs between the five trap branches.
            Call Sifon1("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon2" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon2("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon3" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon3("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon4" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon4("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        ' Each dialog branch creates a new form instance. Clicking a direction again while a
        ' dialog is still open therefore opens a second one beside it.
        If strObjekat = "dxelbow45" Then
            ' The dialog is modeless, so this handler returns before the user enters dimensions.
            ' Form2 serves elbows, cleanouts, caps and revizija; Form3 serves branches; Form4
            ' serves only reduction.
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "dxelbow451" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "kapa" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "elbow45" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "relbow45" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "elbow90" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "relbow90" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "rc1" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "vc" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "rc2" Then
            Application.ShowModelessDialog(New Form2)
        End If
        ' Form3 receives eleven names: the four branche variants, both dbranche names, both
        ' brancheelbow names, rt, rg and rotb.
        If strObjekat = "branche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rbranche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "branche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rbranche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "dbranche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "dbranche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        ' reduction is the only name that opens Form4, so a change to Form4 affects only this
        ' fitting.
        If strObjekat = "reduction" Then
            Application.ShowModelessDialog(New Form4)
        End If
        If strObjekat = "brancheelbow" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "brancheelbow_1" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rt" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rg" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rotb" Then
            Application.ShowModelessDialog(New Form3)
        End If
        ' The checks cover 28 names: five traps, eleven for Form2, eleven for Form3 and one for
        ' Form4. If strObjekat matches none of them, nothing is drawn or opened and frm is left
        ' disabled.
        If strObjekat = "revizija" Then
            Application.ShowModelessDialog(New Form2)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as PictureBox3 with a base angle of 2.35619449, which is 3*pi/4 radians (135°).
    ''' For example, kut_zaokreta = 0 gives rotacija = 2.35619449.
    ''' </summary>
    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        ' For example, kut_zaokreta = 0.5 gives 2.85619449. kut_zaokreta = -0.78539816 gives
        ' 1.57079633, the same angle PictureBox3 gives with no rotation.
        rotacija = 2.35619449 + kut_zaokreta
        strTocka = "R"
        ' frm is disabled before any branch runs, as in PictureBox3_Click. Only the trap branches
        ' below turn it back on.
        frm.Enabled = False
        If Me.RadioButton1.Checked = True Then
            strTocka = "R"
        End If
        If Me.RadioButton2.Checked = True Then
            strTocka = "M"
        End If
        If Me.RadioButton3.Checked = True Then
            strTocka = "G"
        End If
        If Me.RadioButton4.Checked = True Then
            strTocka = "B"
        End If
        If Me.RadioButton5.Checked = True Then
            strTocka = "O"
        End If

        ' In this direction the traps get 50, 50 instead of the 90, 90 used by the other two
        ' direction buttons.
        If strObjekat = "sifon" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon1" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon1("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon2" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon2("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon3" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon3("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon4" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon4("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        ' Apart from the base angle and the trap numbers, this handler repeats PictureBox3_Click
        ' branch for branch. A fitting added to one direction handler must be added to all three,
        ' and to Button23_Click for its preview.
        If strObjekat = "dxelbow45" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "dxelbow451" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "kapa" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "elbow45" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "relbow45" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "elbow90" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "relbow90" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "rc1" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "vc" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "rc2" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "branche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rbranche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "branche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rbranche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "dbranche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "dbranche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "reduction" Then
            Application.ShowModelessDialog(New Form4)
        End If
        If strObjekat = "brancheelbow" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "brancheelbow_1" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rt" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rg" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rotb" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "revizija" Then
            Application.ShowModelessDialog(New Form2)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as PictureBox3 with a base angle of 3.14159265, which is pi radians (180°). Traps
    ''' use 90, 90 as in PictureBox3.
    ''' </summary>
    Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
        ' For example, kut_zaokreta = 0.5 gives 3.64159265, which is more than pi. The sum is not
        ' brought back into any range before it reaches the trap calls or the dialogs.
        rotacija = 3.14159265 + kut_zaokreta
        strTocka = "R"
        frm.Enabled = False

        If Me.RadioButton1.Checked = True Then
            strTocka = "R"
        End If
        If Me.RadioButton2.Checked = True Then
            strTocka = "M"
        End If
        If Me.RadioButton3.Checked = True Then
            strTocka = "G"
        End If
        If Me.RadioButton4.Checked = True Then
            strTocka = "B"
        End If
        If Me.RadioButton5.Checked = True Then
            strTocka = "O"
        End If
        ' The trap calls here pass the same 90, 90 pair as PictureBox3. Those two handlers differ
        ' only in the base angle they add.
        If strObjekat = "sifon" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon1" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon1("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon2" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon2("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon3" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon3("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon4" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Call Sifon4("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        ' As in the other handlers, these branches only open the dialog. rotacija and strTocka are
        ' already stored in their fields before the dialog appears.
        If strObjekat = "dxelbow45" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "dxelbow451" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "kapa" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "elbow45" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "relbow45" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "elbow90" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "relbow90" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "rc1" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "vc" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "rc2" Then
            Application.ShowModelessDialog(New Form2)
        End If
        If strObjekat = "branche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rbranche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "branche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rbranche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "dbranche90" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "dbranche45" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "reduction" Then
            Application.ShowModelessDialog(New Form4)
        End If
        If strObjekat = "brancheelbow" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "brancheelbow_1" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rt" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rg" Then
            Application.ShowModelessDialog(New Form3)
        End If
        If strObjekat = "rotb" Then
            Application.ShowModelessDialog(New Form3)
        End If
        ' revizija is the last check. It opens Form2 like the elbows and caps, although its
        ' preview image, 23, sits among images used by Form3 names.
        If strObjekat = "revizija" Then
            Application.ShowModelessDialog(New Form2)
        End If
    End Sub
End Class
