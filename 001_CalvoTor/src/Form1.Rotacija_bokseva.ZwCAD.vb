' Lets the user pick one line in the active ZwCAD drawing, turns its direction into a small
' rotation offset and then places or configures a fitting using that offset. stari_select stores
' the offset in the shared field kut_zaokreta and shows a preview picture chosen by the current
' strObjekat. PictureBox8_Click later adds kut_zaokreta to a fixed base angle, reads the
' connection letter from the radio buttons, and either draws a siphon variant directly or opens
' Form2, Form3 or Form4 as a modeless dialog. The click therefore reflects whichever line was
' picked last. Form1_Shown centres the form on a monitor named in the registry.
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.Geometry
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub PictureBox8_Click(sender As Object, e As EventArgs)
        ' The picked line's offset is added to a fixed base angle, so with kut_zaokreta = 0.1 the
        ' result is 5.59778714; with no line picked yet, kut_zaokreta keeps whatever value it
        ' already held.
        rotacija = 5.49778714 + kut_zaokreta

        ' "R" is the fallback when no radio button is checked; otherwise each later check
        ' overwrites it, so the last checked button in this order decides the letter.
        strTocka = "R"
        ' Only the siphon branches below set frm.Enabled back to True in this method; for every
        ' other strObjekat frm stays disabled while the dialog opens.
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
        ' strObjekat holds one string and these values are all distinct, so at most one branch in
        ' the whole chain runs; an unknown value does nothing beyond disabling frm.
        If strObjekat = "sifon" Then
            frm.Enabled = True
            Me.Hide()
            ' kf1 is set to 1.08 before each siphon call, and the form is hidden first so the
            ' drawing is reachable while Sifon runs; all five variants get the same "DN 50", 90,
            ' 90 arguments.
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
        ' Types other than siphons are not drawn here: elbows, kapa, rc1, rc2, vc and revizija
        ' open Form2, branch-type objects plus rt, rg and rotb open Form3, and reduction opens
        ' Form4.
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
    ''' The form is hidden so the user can select in the drawing, and only one line is accepted.
    ''' Cancel reshows the form; OK retries by calling this method again. The retry starts its own
    ''' transaction while the outer one is still open. After a nested call returns, the outer call
    ''' also reaches the final Me.Show.
    ''' </summary>
    Sub stari_select()
        Me.Hide()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' A one-element filter on the DXF entity type "Line" keeps GetSelection from accepting any
        ' other entity type.
        Dim Filter(0) As ZwSoft.ZwCAD.DatabaseServices.TypedValue
        Filter.SetValue(New TypedValue(DxfCode.Start, "Line"), 0)
        Dim Objekti As New SelectionFilter(Filter)
        Using trans As Transaction = db.TransactionManager.StartTransaction
            'FUNKCIJA ZA ODABIR OBJEKATA NA CRTEŽU
            'Pokušava se napraviti seleckija objekata

            Dim Selekcija As PromptSelectionResult = doc.Editor.GetSelection(Objekti)
            If (Selekcija.Status <> ZwSoft.ZwCAD.EditorInput.PromptStatus.OK) Then
                ' vbOKCancel + vbOKOnly is 1 + 0, so the box shows OK and Cancel; OK leads to
                ' another selection attempt.
                Dim res As MsgBoxResult = MsgBox("Oznacite samo jednu liniju!", vbOKCancel + vbOKOnly, "MELREMEX poruka:")
                If res = vbOK Then
                    stari_select()
                Else
                    Me.Show()
                    Exit Sub
                End If
            Else
                Dim sset As SelectionSet = Selekcija.Value
                ' A selection of two or more lines is rejected the same way as a failed or
                ' cancelled prompt.
                If sset.Count <> 1 Then
                    Dim res As MsgBoxResult = MsgBox("Oznacite samo jednu liniju!", vbOKCancel + vbOKOnly, "MELREMEX poruka:")
                    If res = vbOK Then
                        stari_select()
                    Else
                        Me.Show()
                        Exit Sub
                    End If
                Else
                    'dohvatiti sve id-ove objekata
                    Dim selekcija1 As New ObjectIdCollection
                    ' Only the first entity that passes the Line test is used, because Exit For
                    ' ends the loop after it.
                    selekcija1 = New ObjectIdCollection(sset.GetObjectIds)

                    ' Daljnja obradba po pojedinom objektu
                    Dim id1 As ObjectId
                    For Each id1 In selekcija1
                        Dim objEntity1 As Entity = trans.GetObject(id1, OpenMode.ForRead)
                        ' The type test guards the DirectCast below, even though the filter
                        ' already limits the selection to lines.
                        If TypeOf objEntity1 Is Line Then
                            'PROVJERA DALI SE KUT PREKLAPA SA JEDNIM OD KUTOVAVA na 45,90,135,180,225,270,315
                            Dim ln2 As Line = DirectCast(objEntity1, Line)
                            Dim strt1 As ZwSoft.ZwCAD.Geometry.Point2d = New ZwSoft.ZwCAD.Geometry.Point2d(ln2.StartPoint.X, ln2.StartPoint.Y)
                            Dim endt1 As ZwSoft.ZwCAD.Geometry.Point2d = New ZwSoft.ZwCAD.Geometry.Point2d(ln2.EndPoint.X, ln2.EndPoint.Y)
                            ' The vector runs from start to end point, and its Angle is measured
                            ' from the positive X axis, so reversing the line's direction adds π
                            ' to the angle.
                            Dim vctr1 As ZwSoft.ZwCAD.Geometry.Vector2d = strt1.GetVectorTo(endt1)
                            Dim angle_rad As Double = vctr1.Angle
                            '-----rotacija za inicijalizaciju obrtanja
                            Dim kut2 As Double = 0
                            If angle_rad > 0 And angle_rad < Math.PI / 4 Then kut2 = angle_rad
                            If angle_rad >= Math.PI / 4 And angle_rad < Math.PI / 2 Then kut2 = angle_rad - Math.PI / 4 '45 stupnjeva
                            If angle_rad >= Math.PI / 2 And angle_rad < 3 * Math.PI / 4 Then kut2 = angle_rad - Math.PI / 2 '90 stupnjeva 
                            If angle_rad >= 3 * Math.PI / 4 And angle_rad < Math.PI Then kut2 = angle_rad - 3 * Math.PI / 4 '135 stupnjeva 
                            If angle_rad >= Math.PI And angle_rad < 5 * Math.PI / 4 Then kut2 = angle_rad - Math.PI '180 stupnjeva 
                            If angle_rad >= 5 * Math.PI / 4 And angle_rad < 3 * Math.PI / 2 Then kut2 = angle_rad - 5 * Math.PI / 4 '225 stupnjeva 
                            If angle_rad >= 3 * Math.PI / 2 And angle_rad < 7 * Math.PI / 4 Then kut2 = angle_rad - 3 * Math.PI / 2 '270 stupnjeva 
                            If angle_rad >= 7 * Math.PI / 4 Then kut2 = angle_rad - 7 * Math.PI / 4 '315 stupnjeva
                            kut_zaokreta = kut2
                            ' The offset is converted to whole degrees for display, e.g. 0.175 ×
                            ' 57.2957795 ≈ 10.03, which rounds to 10. The outer Math.Round gets an
                            ' already whole number and changes nothing.
                            kut_stupnjevi = Math.Round(Math.Round(kut_zaokreta * 57.2957795, 0))
                            GroupBox2.Text = "Kut zaokreta: " & kut_stupnjevi

                            ' Each object type selects its own preview picture from ImageList2.
                            ' The indices do not follow the order of these checks (dbranche45 uses
                            ' 20, dxelbow45 uses 16), so adding a type means matching its image
                            ' index by hand. vc and kapa go through rotacija_bokseva1 instead of
                            ' rotacija_bokseva.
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
                            '------nastavak za kut zaokreta račvi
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
                            '---------kut zaokreta kod redukcija
                            If strObjekat = "rc1" Then
                                rotacija_bokseva(ImageList2.Images(8))
                            End If
                            If strObjekat = "rc2" Then
                                rotacija_bokseva(ImageList2.Images(9))
                            End If
                            '-----------kut zaokreta kod šifona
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
                            If strObjekat = "reduction" Then
                                rotacija_bokseva(ImageList2.Images(15))
                            End If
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

                            If strObjekat = "vc" Then
                                rotacija_bokseva1(ImageList2.Images(24))
                            End If
                            If strObjekat = "rt" Then
                                rotacija_bokseva(ImageList2.Images(25))
                            End If
                            If strObjekat = "rg" Then
                                rotacija_bokseva(ImageList2.Images(26))
                            End If
                            If strObjekat = "revizija" Then
                                rotacija_bokseva(ImageList2.Images(23))
                            End If
                            If strObjekat = "kapa" Then
                                rotacija_bokseva1(ImageList2.Images(27))
                            End If
                            Exit For
                        End If
                    Next
                End If
            End If
        End Using
        ' The form reappears after a successful pick and also after retries, because every path
        ' that does not exit early falls through to here.
        Me.Show()
    End Sub


    Private Sub Button31_MouseMove(sender As Object, e As MouseEventArgs)


    End Sub


    ''' <summary>
    ''' When the form is first shown, Button24 gets the zatvori resource image via
    ''' ResizeImageForButton with 30, and the form is then moved to the monitor stored in the
    ''' registry.
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs)
        Dim Zatvori As System.Drawing.Image = My.Resources.zatvori
        Button24.Image = ResizeImageForButton(Zatvori, Button24, 30)
        Button24.ImageAlign = ContentAlignment.MiddleCenter
        Button24.TextImageRelation = TextImageRelation.ImageBeforeText
        ' Centriraj na odabrani ekran
        Dim ekran As Screen
        ' If the registry value is absent or matches no screen's DeviceName, the loop changes
        ' nothing and the form keeps its existing position.
        Dim ESSmonitor As String = "0"
        ' Registry.GetValue returns the supplied default, Nothing, when the value is missing, and
        ' also returns Nothing when the key does not exist; both cases keep the "0" default.
        If Not Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) Is Nothing Then
            ESSmonitor = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)
        End If
        For Each ekran In Screen.AllScreens
            If (ekran.DeviceName.ToString = ESSmonitor) Then
                ' Setting Location on the already shown form moves it at once; Manual stops the
                ' start-position setting from governing the placement.
                StartPosition = FormStartPosition.Manual
                ' The Double results are converted to Integer, so with a 1920×1040 working area
                ' and an 800×600 form, left = 960 − 400 = 560 and top = 520 − 300 = 220.
                Dim top As Integer = ekran.WorkingArea.Height / 2 - Me.Height / 2
                Dim left As Integer = ekran.WorkingArea.Width / 2 - Me.Width / 2
                ' The offsets are added to the screen's working area origin, which places the form on
                ' that monitor in virtual-desktop coordinates.
                Location = ekran.WorkingArea.Location +
                    New Point(left, top)
                ' The first screen whose DeviceName matches wins, and the rest are not checked.
                Exit For
            End If
        Next
    End Sub
End Class
