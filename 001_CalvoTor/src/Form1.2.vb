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
        If RadioButton2.Checked = True Then strTocka = "M"
        If RadioButton3.Checked = True Then strTocka = "G"
        If RadioButton4.Checked = True Then strTocka = "B"
        If RadioButton5.Checked = True Then strTocka = "O"

        ' These are separate Ifs rather than an ElseIf chain. The names are distinct, so at most
        ' one branch runs, and an unknown name draws nothing and opens no dialog.
        If strObjekat = "sifon" Then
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

        ' Each click builds a new Form2, so repeated clicks can open several dialogs. The picker
        ' stays visible here, unlike in the siphon branches.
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

        ' All branch-type fittings share Form3.
        If strObjekat = "branche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rbranche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "branche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rbranche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "dbranche90" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "dbranche45" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        ' "reduction" is the only object routed to Form4.
        If strObjekat = "reduction" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form4)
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
        strTocka = "R"
        ' frm stays disabled unless a siphon branch below re-enables it.
        frm.Enabled = False

        If RadioButton1.Checked = True Then strTocka = "R"
        If RadioButton2.Checked = True Then strTocka = "M"
        If RadioButton3.Checked = True Then strTocka = "G"
        If RadioButton4.Checked = True Then strTocka = "B"
        If RadioButton5.Checked = True Then strTocka = "O"

        ' An unmatched strObjekat falls through every check and leaves frm disabled.
        If strObjekat = "sifon" Then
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
        If strObjekat = "reduction" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form4)
        If strObjekat = "brancheelbow" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "brancheelbow_1" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rt" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rg" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rotb" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)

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
        frm.Enabled = False
        If RadioButton1.Checked = True Then strTocka = "R"
        If RadioButton2.Checked = True Then strTocka = "M"
        If RadioButton3.Checked = True Then strTocka = "G"
        If RadioButton4.Checked = True Then strTocka = "B"
        If RadioButton5.Checked = True Then strTocka = "O"

        ' Only siphons are drawn directly. Every other known object opens a modeless dialog and
        ' leaves the picker shown.
        If strObjekat = "sifon" Then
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
        If strObjekat = "reduction" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form4)
        If strObjekat = "brancheelbow" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "brancheelbow_1" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rt" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rg" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)
        If strObjekat = "rotb" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form3)

        If strObjekat = "revizija" Then Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(New Form2)
    End Sub


End Class
