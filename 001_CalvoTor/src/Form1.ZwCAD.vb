' Handles three clicks on Form1 by branching on the shared field strObjekat, which holds the name
' of the currently selected object kind. Button23_Click resets the turn angle and its caption,
' then passes the matching ImageList2 picture to rotacija_bokseva or rotacija_bokseva1.
' PictureBox3_Click and PictureBox4_Click each add kut_zaokreta to a fixed base angle in radians
' and read a one-letter code from RadioButton1 to RadioButton5 into strTocka. They then either
' call a Sifon routine directly or open Form2, Form3 or Form4 as a ZwCAD modeless dialog.
' rotacija, strTocka and kf1 are assigned before that call, so they already hold this click's
' values when a Sifon routine runs or a dialog opens.
Imports System.Math
Imports System.Resources
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Colors

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    'kutnici 45 i 90*************************************************************************
    Private Sub Button23_Click(sender As Object, e As EventArgs)
        ' Clears kut_zaokreta, the angle the PictureBox handlers add to their radian base,
        ' together with kut_stupnjevi so the two values stay in step; the caption below shows the
        ' zero value to match.
        kut_zaokreta = 0
        kut_stupnjevi = 0
        GroupBox2.Text = "Kut zaokreta: 0°"

        ' Each If is tested on its own rather than with ElseIf, and strObjekat can equal only one
        ' literal, so at most one preview call runs. The index is fixed per name, e.g. "relbow90"
        ' passes ImageList2.Images(3).
        If strObjekat = "elbow45" Then
            rotacija_bokseva(ImageList2.Images(0))
        End If
        If strObjekat = "relbow45" Then
            rotacija_bokseva(ImageList2.Images(1))
        End If
        If strObjekat = "elbow90" Then
            rotacija_bokseva(ImageList2.Images(2))
        End If
        If strObjekat = "relbow90" Then
            rotacija_bokseva(ImageList2.Images(3))
        End If
        'Grane**************************************************************************
        If strObjekat = "branche45" Then
            rotacija_bokseva(ImageList2.Images(4))
        End If

        If strObjekat = "rbranche45" Then
            rotacija_bokseva(ImageList2.Images(5))
        End If
        If strObjekat = "branche90" Then
            rotacija_bokseva(ImageList2.Images(6))
        End If
        If strObjekat = "rbranche90" Then
            rotacija_bokseva(ImageList2.Images(7))
        End If
        'Redukcija*************************************************************************
        If strObjekat = "rc1" Then
            rotacija_bokseva(ImageList2.Images(8))
        End If
        If strObjekat = "rc2" Then
            rotacija_bokseva(ImageList2.Images(9))
        End If
        'Sifon*************************************************************************
        If strObjekat = "sifon" Then
            rotacija_bokseva(ImageList2.Images(10))
        End If
        If strObjekat = "sifon1" Then
            rotacija_bokseva(ImageList2.Images(11))
        End If
        If strObjekat = "sifon2" Then
            rotacija_bokseva(ImageList2.Images(12))
        End If
        If strObjekat = "sifon3" Then
            rotacija_bokseva(ImageList2.Images(13))
        End If
        If strObjekat = "sifon4" Then
            rotacija_bokseva(ImageList2.Images(14))
        End If
        'Druge dodatne grane********************************************************************
        If strObjekat = "reduction" Then
            rotacija_bokseva(ImageList2.Images(15))
        End If
        ' Indices here do not follow source order: dbranche45 and dbranche90 use 20 and 21, while
        ' the dxelbow and brancheelbow names below use 16 to 19. Keep this mapping in line with
        ' ImageList2 if images are inserted or reordered.
        If strObjekat = "dbranche45" Then
            rotacija_bokseva(ImageList2.Images(20))
        End If
        If strObjekat = "dbranche90" Then
            rotacija_bokseva(ImageList2.Images(21))
        End If
        If strObjekat = "dxelbow45" Then
            rotacija_bokseva(ImageList2.Images(16))
        End If
        If strObjekat = "dxelbow451" Then
            rotacija_bokseva(ImageList2.Images(17))
        End If
        If strObjekat = "brancheelbow" Then
            rotacija_bokseva(ImageList2.Images(18))
        End If
        If strObjekat = "brancheelbow_1" Then
            rotacija_bokseva(ImageList2.Images(19))
        End If
        If strObjekat = "rotb" Then
            rotacija_bokseva(ImageList2.Images(22))
        End If
        ' "vc" goes to rotacija_bokseva1 instead of rotacija_bokseva, as does "kapa" at the end;
        ' every other name here uses rotacija_bokseva.
        If strObjekat = "vc" Then
            rotacija_bokseva1(ImageList2.Images(24))
        End If
        If strObjekat = "rt" Then
            rotacija_bokseva(ImageList2.Images(25))
        End If
        If strObjekat = "rg" Then
            rotacija_bokseva(ImageList2.Images(26))
        End If
        'Revizija*************************************************************************************
        If strObjekat = "revizija" Then
            ' revizija takes index 23, which lies between rotb (22) and vc (24) above, so the
            ' order of these checks does not match the order of the images.
            rotacija_bokseva(ImageList2.Images(23))
        End If
        'Kapa s navojem***************************************************************************
        If strObjekat = "kapa" Then
            rotacija_bokseva1(ImageList2.Images(27))
        End If
    End Sub
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs)
        ' 1.57079633 is π/2 radians (90°). The current turn angle is added as it stands, so
        ' kut_zaokreta = 0.5 gives a rotacija of about 2.0708.
        rotacija = 1.57079633 + kut_zaokreta
        ' "R" is the fallback code. The checks below overwrite it in order, so if more than one
        ' button were checked, the last one checked would win.
        strTocka = "R"
        ' frm is disabled before dispatch. Only the Sifon branches below re-enable it; the dialog
        ' branches leave it disabled when this handler returns.
        frm.Enabled = False
        If RadioButton1.Checked Then
            strTocka = "R"
        End If
        If RadioButton2.Checked Then
            strTocka = "M"
        End If
        If RadioButton3.Checked Then
            strTocka = "G"
        End If
        If RadioButton4.Checked Then
            strTocka = "B"
        End If
        If RadioButton5.Checked Then
            strTocka = "O"
        End If
        ' Each Sifon branch re-enables frm, hides this form and sets kf1 to 1.08 before calling
        ' its routine, so the factor is already set when drawing starts.
        If strObjekat = "sifon" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            ' Passes the size text "DN 50", the numeric pair 90, 90, the rotation computed above,
            ' the point code and strLejer.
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
        ' The remaining names each open a new modeless dialog through the ZwCAD application
        ' object, so the editor is not blocked while it is shown. Elbows, kapa, rc1, rc2, vc and
        ' revizija get Form2.
        If strObjekat = "dxelbow45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "dxelbow451" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "kapa" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "elbow45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "relbow45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "elbow90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "relbow90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "rc1" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "vc" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "rc2" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        ' Branch-type names, including brancheelbow, rt, rg and rotb further down, open Form3
        ' instead.
        If strObjekat = "branche45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rbranche45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "branche90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rbranche90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "dbranche90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "dbranche45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        ' reduction is the only name in this handler that opens Form4.
        If strObjekat = "reduction" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form4())
        End If
        If strObjekat = "brancheelbow" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "brancheelbow_1" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rt" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rg" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rotb" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        ' If strObjekat matches none of the names, nothing opens and the handler returns with frm
        ' still disabled.
        If strObjekat = "revizija" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If


    End Sub
    Private Sub PictureBox4_Click(sender As Object, e As EventArgs)
        ' Same flow as PictureBox3_Click but with a base of 2.35619449, which is 3π/4 radians
        ' (135°). With kut_zaokreta = 0 the rotation is 135°, and with 0.5 it is about 2.8562.
        rotacija = 2.35619449 + kut_zaokreta
        strTocka = "R"
        frm.Enabled = False
        ' The point code is read the same way as in PictureBox3_Click and falls back to "R" when
        ' no listed button is checked.
        If RadioButton1.Checked Then
            strTocka = "R"
        End If
        If RadioButton2.Checked Then
            strTocka = "M"
        End If
        If RadioButton3.Checked Then
            strTocka = "G"
        End If
        If RadioButton4.Checked Then
            strTocka = "B"
        End If
        If RadioButton5.Checked Then
            strTocka = "O"
        End If
        If strObjekat = "sifon" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            ' Unlike PictureBox3_Click, which passes 90, 90, the Sifon calls here pass 50, 50 as
            ' the two numeric arguments. The size text stays "DN 50" and kf1 stays 1.08.
            Sifon("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon1" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon1("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon2" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon2("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon3" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon3("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        If strObjekat = "sifon4" Then
            frm.Enabled = True
            Me.Hide()
            kf1 = 1.08
            Sifon4("DN 50", 50, 50, rotacija, strTocka, strLejer)
        End If
        ' The dialog mapping matches PictureBox3_Click name for name. A new object kind must be
        ' added to both handlers to behave the same from either picture box.
        If strObjekat = "dxelbow45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "dxelbow451" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "kapa" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "elbow45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "relbow45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "elbow90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "relbow90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "rc1" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "vc" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "rc2" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If
        If strObjekat = "branche45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rbranche45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "branche90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rbranche90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "dbranche90" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "dbranche45" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "reduction" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form4())
        End If
        If strObjekat = "brancheelbow" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "brancheelbow_1" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rt" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rg" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        If strObjekat = "rotb" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form3())
        End If
        ' revizija again opens Form2. As in the other handler, a name with no match leaves frm
        ' disabled and opens nothing.
        If strObjekat = "revizija" Then
            ZwSoft.ZwCAD.ApplicationServices.Application.ShowModelessDialog(New Form2())
        End If

    End Sub
End Class
