Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.Windows
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Bson
Imports Application = ZwSoft.ZwCAD.ApplicationServices.Application

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Click handler that turns the current picture choice into a placement. It stores a base angle
    ''' of about pi plus kut_zaokreta in rotacija and turns the checked radio button into a
    ''' one-letter code in strTocka. It then branches on strObjekat: siphon names are drawn at once
    ''' through Sifon to Sifon4, and every other recognised name opens a sizing form. The sender and
    ''' e arguments are not read.
    ''' </summary>
    Private Sub PictureBox5_Click(sender As Object, e As EventArgs)
        ' Angle in radians: 3.14159265 is about pi (180 degrees), added to the kut_zaokreta
        ' offset. PictureBox6 and PictureBox7 differ only in this constant, so any change to the
        ' dispatch below has to be repeated in all three handlers.
        rotacija = 3.14159265 + kut_zaokreta
        ' "R" stays when no radio button is checked. The checks below are separate Ifs, so if more
        ' than one were checked the last one, RadioButton5 giving "O", would win.
        strTocka = "R"
        ' frm is disabled before dispatch. Only the siphon branches enable it again in this
        ' handler; the dialog branches leave it disabled when the handler returns.
        frm.Enabled = False
        ' The letters R, M, G, B and O are the only values strTocka can take in this handler. The
        ' siphon routines receive the chosen letter as an argument.
        If RadioButton1.Checked = True Then
            strTocka = "R"
        End If
        If RadioButton2.Checked = True Then
            strTocka = "M"
        End If
        If RadioButton3.Checked = True Then
            strTocka = "G"
        End If
        If RadioButton4.Checked = True Then
            strTocka = "B"
        End If
        If RadioButton5.Checked = True Then
            strTocka = "O"
        End If
        ' Siphons are drawn straight away with fixed arguments "DN 50", 90, 90, with no sizing
        ' dialog. frm is re-enabled and this form hidden before the drawing call.
        If strObjekat = "sifon" Then
            frm.Enabled = True
            Me.Hide()
            ' kf1 is a field, not an argument, so it has to be set before each Sifon call; every
            ' siphon variant sets it to 1.08.
            kf1 = 1.08
            ' strLejer is not assigned anywhere in this handler, so the layer passed is whatever
            ' value the field already held. "DN 50" and the two 90s are the same on every click,
            ' so only rotacija, strTocka and strLejer can vary between siphon drawings.
            Sifon("DN 50", 90, 90, rotacija, strTocka, strLejer)
        End If
        ' These are plain If blocks, not ElseIf, so every comparison runs on each click. All the
        ' names tested are different, so at most one branch matches. String = follows the
        ' project's Option Compare setting; under the default Binary mode, letter case matters.
        If strObjekat = "sifon1" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            ' This block differs from the sifon block only in calling Sifon1. The other siphon
            ' blocks repeat the same steps in the same order: enable frm, hide, set kf1, draw.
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
        ' The dialogs are created without arguments, so rotacija, strTocka and strObjekat are left
        ' in fields for them. ShowModelessDialog returns at once, so this handler finishes before
        ' any sizes are entered.
        If strObjekat = "dxelbow45" Then
            ' A new Form2 is created on every matching click, so two quick clicks open two
            ' separate dialogs.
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
        ' Branch fittings, brancheelbow, rt, rg and rotb open Form3. Reduction opens Form4.
        ' Elbows, kapa, rc1, vc, rc2 and revizija open Form2.
        If strObjekat = "branche45" Then
            ' The plain, r-prefixed and d-prefixed 45 and 90 branch names all open the same Form3.
            ' At this point the only thing telling them apart is the strObjekat value left in the
            ' field.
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
            ' Reduction is the only name routed to Form4.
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
        ' A strObjekat that matches none of these names draws nothing and opens no dialog.
        If strObjekat = "revizija" Then
            ' Revizija opens Form2 like the elbows, even though it is tested after the Form3
            ' group. Block order has no effect, since at most one name matches.
            Application.ShowModelessDialog(New Form2)
        End If

    End Sub
    ''' <summary>
    ''' Same flow as PictureBox5_Click, but with base angle 3.92699082 instead of 3.14159265. For
    ''' kut_zaokreta = 0.5, rotacija becomes 3.92699082 + 0.5 = 4.42699082, which is about 253.6
    ''' degrees.
    ''' </summary>
    Private Sub PictureBox6_Click(sender As Object, e As EventArgs)
        ' 3.92699082 is about 5*pi/4, so with kut_zaokreta = 0 the fitting is turned 225 degrees.
        rotacija = 3.92699082 + kut_zaokreta
        strTocka = "R"
        ' frm is disabled before any branch is tested. A strObjekat matching none of the names
        ' below therefore leaves frm disabled when the handler returns, with nothing drawn and no
        ' dialog opened.
        frm.Enabled = False
        ' Same insertion-point selection as in PictureBox5_Click; "R" is kept when nothing is
        ' checked.
        If RadioButton1.Checked = True Then
            strTocka = "R"
        End If
        If RadioButton2.Checked = True Then
            strTocka = "M"
        End If
        If RadioButton3.Checked = True Then
            strTocka = "G"
        End If
        If RadioButton4.Checked = True Then
            strTocka = "B"
        End If
        If RadioButton5.Checked = True Then
            strTocka = "O"
        End If
        ' The siphon arguments match PictureBox5_Click except rotacija. With kut_zaokreta = 0,
        ' Sifon here receives about 3.927, where PictureBox5 passes about 3.142.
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
        ' kf1 is set right before each call, so whatever kf1 held earlier, Sifon2 sees 1.08.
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
        ' At this point rotacija holds the 5*pi/4-based value. Apart from that field, the dialog
        ' branches here match those in the other two handlers, so a change to one list of names
        ' has to be copied to both others.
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
        ' Reduction goes to Form4 here too, keeping this handler in step with PictureBox5_Click
        ' and PictureBox7_Click.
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
        ' After this last test the handler returns. On any dialog path, frm is still disabled and
        ' this form is still shown, since only the siphon branches call Me.Hide.
        If strObjekat = "revizija" Then
            Application.ShowModelessDialog(New Form2)
        End If

    End Sub

    ''' <summary>
    ''' Same flow again, with base angle 4.71238898. For kut_zaokreta = -1.57079633, a quarter turn
    ''' back, rotacija becomes 3.14159265: the same value PictureBox5_Click gives with a zero
    ''' offset.
    ''' </summary>
    Private Sub PictureBox7_Click(sender As Object, e As EventArgs)
        ' 4.71238898 is about 3*pi/2 (270 degrees). With kut_zaokreta = 2 the sum is about 6.71,
        ' past 2*pi, and it is not wrapped back here.
        rotacija = 4.71238898 + kut_zaokreta
        ' With no radio button checked, the default "R" gives the same code as checking
        ' RadioButton1.
        strTocka = "R"
        frm.Enabled = False
        If RadioButton1.Checked = True Then
            strTocka = "R"
        End If
        If RadioButton2.Checked = True Then
            strTocka = "M"
        End If
        If RadioButton3.Checked = True Then
            strTocka = "G"
        End If
        If RadioButton4.Checked = True Then
            strTocka = "B"
        End If
        If RadioButton5.Checked = True Then
            strTocka = "O"
        End If
        ' With kut_zaokreta = 0, Sifon here receives 4.71238898. Every other argument is identical
        ' to the siphon calls in the other two handlers.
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
        ' Unlike the siphon blocks, the dialog blocks do not call Me.Hide, so this form stays
        ' visible alongside the new dialog.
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
        ' As in the other handlers, reduction is the one name that opens Form4 rather than Form2
        ' or Form3.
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
        ' This is the final name tested. Any strObjekat outside the names above falls through
        ' every block, leaving only the rotacija and strTocka assignments and the disabled frm as
        ' effects of the click.
        If strObjekat = "revizija" Then
            Application.ShowModelessDialog(New Form2)
        End If

    End Sub
End Class
