Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the 225° direction. The three PictureBox handlers differ only in their base angle, so
    ''' any change to the reference point or object routing must be made in all three.
    ''' </summary>
    Private Sub PictureBox6_Click(sender As Object, e As EventArgs) Handles PictureBox6.Click
        ' 3.92699082 is 5π/4 radians (225°), and the # suffix keeps it a Double. kut_zaokreta is
        ' added on top, so it must also be in radians. For example, kut_zaokreta = 0.5 gives
        ' 4.42699082.
        rotacija = 3.92699082# + kut_zaokreta
        ' "R" is the fallback that remains when no radio button is checked.
        strTocka = "R"
        ' Only the siphon branches below re-enable frm. For dialog objects, and for a strObjekat
        ' that matches nothing, frm is left disabled by this handler.
        frm.Enabled = False
        ' The checks run in order, so if several buttons were checked at once, the last one would
        ' win.
        If RadioButton1.Checked = True Then strTocka = "R"
        ' Each letter is a fixed code passed on as strTocka. A button tested later overwrites a
        ' letter set by an earlier one, so RadioButton5's "O" wins over every other letter.
        If RadioButton2.Checked = True Then strTocka = "M"
        If RadioButton3.Checked = True Then strTocka = "G"
        If RadioButton4.Checked = True Then strTocka = "B"
        ' Only Checked is read, never Visible. A button that a later fitting click hid but left
        ' checked still sets its letter here.
        If RadioButton5.Checked = True Then strTocka = "O"

        ' These are separate Ifs rather than an ElseIf chain. The names are distinct, so at most
        ' one branch runs, and an unknown name draws nothing and opens no dialog.
        If strObjekat = "sifon" Then
            ' Re-enabling frm only in this branch is the one difference from the dialog path.
            ' Moving it outside the If would re-enable frm for Form2, Form3 and Form4 objects as
            ' well.
            frm.Enabled = True
            ' The picker is hidden and frm re-enabled before drawing, because a siphon has no
            ' follow-up dialog.
            Me.Hide()
            ' kf1 is shared state, so it is reset to 1.08 on every siphon pick and a value left by
            ' an earlier object does not carry over.
            kf1 = 1.08
            ' Siphons are always drawn as "DN 50" with fixed 90, 90 arguments. Only the rotation,
            ' reference point and layer come from the user.
            Sifon("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        ' Every siphon variant has its own drawing routine, but all take identical arguments. The
        ' five branches differ only in the name tested and the routine called, and kf1 is reset in
        ' each one, not once before them.
        If strObjekat = "sifon1" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            ' Sifon1 gets the same "DN 50", 90, 90 arguments as Sifon. Only the routine chosen by
            ' strObjekat changes the shape drawn.
            Sifon1("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon2" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon2("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon3" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon3("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon4" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            ' Sifon4 is the only siphon whose fitting button (Button15) also shows RadioButton4.
            ' Its strTocka can therefore be "B" as well as R, M or G.
            Sifon4("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If

        ' Each click builds a new Form2, so repeated clicks can open several dialogs. The picker
        ' stays visible here, unlike in the siphon branches.
        If strObjekat = "dxelbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        ' rotacija and strTocka are assigned above, before New Form2 runs. The dialog is created
        ' after this click's direction and point are already stored in the form's fields.
        If strObjekat = "dxelbow451" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "kapa" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "elbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "relbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "elbow90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "relbow90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        ' rc1 and rc2 expose only RadioButton2. Unless a hidden button is still checked, the point
        ' reaching Form2 for them is "R" or "M".
        If strObjekat = "rc1" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "vc" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "rc2" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)

        ' All branch-type fittings share Form3.
        If strObjekat = "branche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        ' Branch fittings are the objects whose buttons show RadioButton4. Their strTocka can
        ' reach "B", and for dbranche45 and dbranche90 also "O".
        If strObjekat = "rbranche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "branche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rbranche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "dbranche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "dbranche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        ' "reduction" is the only object routed to Form4.
        If strObjekat = "reduction" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form4)
        ' brancheelbow and brancheelbow_1 go to Form3 like the branches, not to Form2 like the
        ' elbows, even though the names contain "elbow".
        If strObjekat = "brancheelbow" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "brancheelbow_1" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rt" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rg" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rotb" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)

        ' "revizija" opens the same Form2 as the elbows and caps.
        If strObjekat = "revizija" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
    End Sub

    ''' <summary>
    ''' Same flow as PictureBox6_Click, with a base angle of 270°.
    ''' </summary>
    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        ' 4.71238898 is 3π/2 radians (270°), offset by kut_zaokreta.
        rotacija = 4.71238898# + kut_zaokreta
        ' strTocka is reset on every click, so a point left from a previous click is never reused
        ' when no radio button is checked.
        strTocka = "R"
        ' frm stays disabled unless a siphon branch below re-enables it.
        frm.Enabled = False

        ' The same five checks as in PictureBox6_Click. Any new reference point letter has to be
        ' added here and in the other two handlers in the same order.
        If RadioButton1.Checked = True Then strTocka = "R"
        If RadioButton2.Checked = True Then strTocka = "M"
        If RadioButton3.Checked = True Then strTocka = "G"
        If RadioButton4.Checked = True Then strTocka = "B"
        If RadioButton5.Checked = True Then strTocka = "O"

        ' An unmatched strObjekat falls through every check and leaves frm disabled.
        If strObjekat = "sifon" Then
            ' The siphon branch order is frm enabled, picker hidden, kf1 set, then drawing. The
            ' drawing call comes last, so it runs with the picker already hidden.
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon1" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon1("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon2" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon2("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon3" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon3("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon4" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon4("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If

        ' Form2 objects leave the picker visible. A second click on a direction box while the
        ' first dialog is open creates a further Form2 with the newly computed rotacija.
        If strObjekat = "dxelbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "dxelbow451" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "kapa" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "elbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "relbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "elbow90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "relbow90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "rc1" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "vc" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "rc2" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)

        ' Form3 receives the branch fittings and the rt, rg and rotb objects. A new branch-like
        ' name has to be added to this list in all three handlers, or it opens nothing.
        If strObjekat = "branche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rbranche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "branche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rbranche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "dbranche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "dbranche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        ' reduction comes from Button16, which shows M and G. strTocka at the moment Form4 is
        ' built is therefore "R", "M" or "G" in normal use.
        If strObjekat = "reduction" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form4)
        If strObjekat = "brancheelbow" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "brancheelbow_1" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rt" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rg" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rotb" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)

        ' revizija comes from Button26. Like the elbows it exposes M and G, and it shares Form2
        ' with them.
        If strObjekat = "revizija" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)

    End Sub

    ''' <summary>
    ''' Same flow as PictureBox6_Click, with a base angle of 315°.
    ''' </summary>
    Private Sub PictureBox8_Click(sender As Object, e As EventArgs) Handles PictureBox8.Click
        ' 5.49778714 is 7π/4 radians (315°). With kut_zaokreta = 0 the result is exactly that
        ' value.
        rotacija = 5.49778714# + kut_zaokreta
        strTocka = "R"
        ' frm is disabled before strObjekat is tested. Even a name that matches nothing leaves frm
        ' disabled after a 315° click.
        frm.Enabled = False
        If RadioButton1.Checked = True Then strTocka = "R"
        If RadioButton2.Checked = True Then strTocka = "M"
        If RadioButton3.Checked = True Then strTocka = "G"
        If RadioButton4.Checked = True Then strTocka = "B"
        If RadioButton5.Checked = True Then strTocka = "O"

        ' Only siphons are drawn directly. Every other known object opens a modeless dialog and
        ' leaves the picker shown.
        If strObjekat = "sifon" Then
            ' If a siphon is picked, the drawing routine runs synchronously inside this click
            ' handler. The picker is hidden for the whole time the siphon is being drawn.
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon1" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon1("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon2" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon2("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon3" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon3("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon4" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon4("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If

        If strObjekat = "dxelbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "dxelbow451" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "kapa" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "elbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "relbow45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "elbow90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "relbow90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "rc1" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "vc" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
        If strObjekat = "rc2" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)

        If strObjekat = "branche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rbranche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "branche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rbranche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "dbranche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "dbranche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        ' Form4 is created only for "reduction" in each of the three handlers. A rename of that
        ' string must be made in all three checks and in Button16_Click.
        If strObjekat = "reduction" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form4)
        If strObjekat = "brancheelbow" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "brancheelbow_1" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rt" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rg" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rotb" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)

        ' A strObjekat not named anywhere above reaches the end of this handler having set only
        ' rotacija, strTocka and frm.Enabled.
        If strObjekat = "revizija" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
    End Sub


    ''' <summary>
    ''' Fitting buttons, in ImageList2's order: each sets strObjekat, turns its preview into the
    ''' direction boxes and shows only the insertion points (M, G, B, O) that insertBlock has for it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' strObjekat is stored first. A direction box clicked afterwards routes by this name, and
        ' until a fitting button is clicked, the direction handlers route by whatever strObjekat
        ' already held.
        strObjekat = "elbow45"
        ' The image index follows the fitting order, not the button number. Button1 to Button22
        ' use images 0 to 21, Button25 uses 22, Button26 uses 23 and Button30 uses 24.
        rotacija_bokseva(ImageList2.Images(0))
        ' The four assignments are separate statements joined by colons. RadioButton1 is never
        ' touched here, so "R" stays selectable for every fitting, while the elbows add only M and
        ' G.
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        ' provjera_rb_a is called after all four Visible assignments. It sees the visibility this
        ' button has just set, not the previous fitting's.
        provjera_rb_a()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        strObjekat = "relbow45"
        rotacija_bokseva(ImageList2.Images(1))
        ' relbow45 shows the same M and G set as elbow45. Only the name and image 1 differ.
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        strObjekat = "elbow90"
        rotacija_bokseva(ImageList2.Images(2))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        strObjekat = "relbow90"
        rotacija_bokseva(ImageList2.Images(3))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        strObjekat = "branche45"
        rotacija_bokseva(ImageList2.Images(4))
        ' The branch fittings are the first buttons here to make RadioButton4 visible, adding "B"
        ' to the points a direction click can send.
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        strObjekat = "rbranche45"
        rotacija_bokseva(ImageList2.Images(5))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        strObjekat = "branche90"
        rotacija_bokseva(ImageList2.Images(6))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        strObjekat = "rbranche90"
        rotacija_bokseva(ImageList2.Images(7))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        strObjekat = "rc1"
        rotacija_bokseva(ImageList2.Images(8))
        ' rc1 hides G, B and O, leaving only R and M. A G, B or O button that stays checked after
        ' being hidden would still be read by the direction handlers.
        RadioButton2.Visible = True : RadioButton3.Visible = False : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        strObjekat = "rc2"
        rotacija_bokseva(ImageList2.Images(9))
        ' rc2 has the same point set as rc1 and also opens Form2.
        RadioButton2.Visible = True : RadioButton3.Visible = False : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        strObjekat = "sifon"
        rotacija_bokseva(ImageList2.Images(10))
        ' The plain siphon exposes only M. Its drawing call therefore gets strTocka "R" or "M"
        ' unless a hidden button remains checked.
        RadioButton2.Visible = True : RadioButton3.Visible = False : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        strObjekat = "sifon1"
        rotacija_bokseva(ImageList2.Images(11))
        ' sifon1 to sifon3 expose M and G, one more point than the plain siphon.
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        strObjekat = "sifon2"
        rotacija_bokseva(ImageList2.Images(12))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        strObjekat = "sifon3"
        rotacija_bokseva(ImageList2.Images(13))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        strObjekat = "sifon4"
        rotacija_bokseva(ImageList2.Images(14))
        ' sifon4 is the only siphon that shows RadioButton4, so "B" can reach Sifon4.
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        ' reduction is routed to Form4 by the direction handlers. Here it only sets the name,
        ' image 15 and the M and G points.
        strObjekat = "reduction"
        rotacija_bokseva(ImageList2.Images(15))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        ' dxelbow45 and dxelbow451 use images 16 and 17 and share the elbow point set. Both are
        ' routed to Form2.
        strObjekat = "dxelbow45"
        rotacija_bokseva(ImageList2.Images(16))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        strObjekat = "dxelbow451"
        rotacija_bokseva(ImageList2.Images(17))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        strObjekat = "brancheelbow"
        rotacija_bokseva(ImageList2.Images(18))
        ' brancheelbow shows M, G and B like the branches, which matches its routing to Form3.
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        strObjekat = "brancheelbow_1"
        rotacija_bokseva(ImageList2.Images(19))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        strObjekat = "dbranche45"
        rotacija_bokseva(ImageList2.Images(20))
        ' dbranche45 and dbranche90 are the only fittings that show all four optional points. They
        ' are the only way RadioButton5's "O" becomes visible in these handlers.
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = True
        provjera_rb_a()
    End Sub

    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        strObjekat = "dbranche90"
        rotacija_bokseva(ImageList2.Images(21))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = True : RadioButton5.Visible = True
        provjera_rb_a()
    End Sub

    Private Sub Button25_Click(sender As Object, e As EventArgs) Handles Button25.Click
        strObjekat = "rotb"
        ' rotb takes image 22 because the image list has no entries for Button23 and Button24. The
        ' index follows the fitting sequence, not the button number.
        rotacija_bokseva(ImageList2.Images(22))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button26_Click(sender As Object, e As EventArgs) Handles Button26.Click
        strObjekat = "revizija"
        ' revizija uses image 23 and the elbow point set.
        rotacija_bokseva(ImageList2.Images(23))
        RadioButton2.Visible = True : RadioButton3.Visible = True : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    Private Sub Button30_Click(sender As Object, e As EventArgs) Handles Button30.Click
        strObjekat = "vc"
        ' vc is the only fitting that calls rotacija_bokseva1 instead of rotacija_bokseva. Any
        ' change to how previews reach the direction boxes has to cover both routines.
        rotacija_bokseva1(ImageList2.Images(24))
        ' All four optional points are hidden for vc. RadioButton1, which no handler here hides,
        ' is the only one left shown.
        RadioButton2.Visible = False : RadioButton3.Visible = False : RadioButton4.Visible = False : RadioButton5.Visible = False
        provjera_rb_a()
    End Sub

    ''' <summary>
    ''' Takes the rotation from a picked line.
    ''' </summary>
    Private Sub Button28_Click(sender As Object, e As EventArgs) Handles Button28.Click
        stari_select()
    End Sub

    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        ' Focus is passed to the AutoCAD main window by its handle before the picker hides, so
        ' input returns to AutoCAD rather than to whichever window would come next.
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Hints with the direction each box draws in, the turn from Button23/stari_select included.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove, PictureBox2.MouseMove, PictureBox3.MouseMove, PictureBox4.MouseMove, PictureBox5.MouseMove, PictureBox6.MouseMove, PictureBox7.MouseMove, PictureBox8.MouseMove
        ' PictureBox1 to PictureBox8 draw at 0° to 315° in steps of 45°.
        Dim kut As Integer = 45 * (CInt(CType(sender, PictureBox).Name.Substring(10)) - 1)
        ' Substring(10) drops the ten letters of "PictureBox", leaving the digits. For
        ' PictureBox7, kut is 45 × 6 = 270, and with kut_stupnjevi = 30 the hint reads "Smjer:
        ' 300°". The sum is not reduced below 360, so 315 plus 90 shows 405°. The hint reads
        ' kut_stupnjevi, while the click handlers add kut_zaokreta, so the two must hold the same
        ' turn in degrees and radians for the hint to match the drawing.
        tooltip1.SetToolTip(sender, "Smjer: " & (kut + kut_stupnjevi) & "°")
    End Sub

End Class
