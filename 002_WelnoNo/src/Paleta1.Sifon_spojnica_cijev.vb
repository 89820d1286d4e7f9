' Handles the palette buttons that choose a 3D object (Sifon_1, Spojnica or Cijev), show its
' previews and set the rotation state that the rest of the class reads. Each pick handler stores
' the object name in IME_OBJEKTA_3D and resets kut_3D. It turns NumericUpDown4's degrees into
' radians in KUT_H and KUT_V, loads a DWG thumbnail into ImageList1/PictureBox1 and, when
' CheckBox1 is checked, a PNG into ImageList2/PictureBox2, then fills the profile list. Button51
' reads a picked line's angle and writes it into NumericUpDown4, which raises ValueChanged to
' rotate the previews and recompute KUT_H or KUT_V. Button52 and Button53 send commands to the
' drawing.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal

Partial Public Class Paleta1
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Picks the Sifon_1 object, shows two radio buttons and loads its previews; with no On Error
    ''' here, a missing thumbnail or PNG file raises an exception.
    ''' </summary>
    Private Sub Button48_Click(sender As Object, e As EventArgs) Handles Button48.Click

        ' Dividing by 57.2957795 (degrees per radian) converts the spinner's degrees, so 90 gives
        ' about 1.5708 rad; both horizontal and vertical angles start equal.
        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = mypalleteWD.NumericUpDown4.Value / 57.2957795
            KUT_V = mypalleteWD.NumericUpDown4.Value / 57.2957795
        End If
        mypalleteWD.Button46.Text = "Ubaci objekt"
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = False
        RadioButton13.Visible = False
        RadioButton14.Visible = False
        ' provjera_rb_a runs after the radio buttons' visibility is set, so it sees the layout for
        ' this object.
        provjera_rb_a()
        ' Only the chosen button gets the highlight colour; every other object button returns to
        ' its visual style, so one highlighted button marks the current pick.
        mypalleteWD.Button48.BackColor = Color.LightSkyBlue
        mypalleteWD.Button48.UseVisualStyleBackColor = False
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True
        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True
        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True


        ' Forcing CheckBox1 on and CheckBox2 off means the PNG preview below is loaded and spinner
        ' changes update KUT_H rather than KUT_V.
        mypalleteWD.CheckBox1.Checked = True
        mypalleteWD.CheckBox2.Checked = False

        IME_OBJEKTA_3D = "Sifon_1"
        ' kut_3D is reset to 0, so the preview rotation passed below is just the negated spinner
        ' value, for example -30 when the spinner shows 30.
        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0

        Dim bitmapimage As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        ' After Clear the count is 0, so the Add branch runs and the thumbnail lands at index 0,
        ' which the ValueChanged handlers read.
        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)

        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bitmapimage)
        Else
            mypalleteWD.ImageList1.Images(0) = bitmapimage
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

        ' The PNG preview fills ImageList2 index 0, which both ValueChanged handlers rotate, so
        ' that list must hold an image before the spinner changes.
        If mypalleteWD.CheckBox1.Checked = True Then
            Dim bitmapimage2 As Image
            bitmapimage2 = Bitmap.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bitmapimage2)
            Else
                mypalleteWD.ImageList2.Images(0) = bitmapimage2
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bitmapimage2.Dispose()
        End If
        ' The source images are disposed once the lists and picture boxes have been set.
        bitmapimage.Dispose()

        ' Sifon loads the "SIFON" profile list; the connector and pipe handlers load "LUK".
        ISPUNI_LISTVIEW_SA_PROFILIMA("SIFON")

        Utils.SetFocusToDwgView()

    End Sub

    ''' <summary>
    ''' Picks the Spojnica object; no radio buttons are shown, and the checkboxes keep their current
    ''' state.
    ''' </summary>
    Private Sub Button49_Click(sender As Object, e As EventArgs) Handles Button49.Click

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = mypalleteWD.NumericUpDown4.Value / 57.2957795
            KUT_V = mypalleteWD.NumericUpDown4.Value / 57.2957795
        End If

        ' Placed after the angle conversion: from here on a failing line, such as a missing image
        ' file, is skipped and the handler continues.
        On Error Resume Next
        mypalleteWD.Button46.Text = "Crtaj spojnicu"
        RadioButton10.Visible = False
        RadioButton11.Visible = False
        RadioButton12.Visible = False
        RadioButton13.Visible = False
        RadioButton14.Visible = False
        provjera_rb_a()
        mypalleteWD.Button49.BackColor = Color.LightSkyBlue
        mypalleteWD.Button49.UseVisualStyleBackColor = False
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True
        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True
        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True

        IME_OBJEKTA_3D = "Spojnica"
        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0

        Dim sImageOriginal As String
        sImageOriginal = Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg"
        Dim bitmapimage As Image = ThumbnailReader.GetBitmap(sImageOriginal)
        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)

        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bitmapimage)
        Else
            mypalleteWD.ImageList1.Images(0) = bitmapimage
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

        If mypalleteWD.CheckBox1.Checked = True Then
            Dim bitmapimage2 As Image
            bitmapimage2 = Bitmap.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bitmapimage2)
            Else
                mypalleteWD.ImageList2.Images(0) = bitmapimage2
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bitmapimage2.Dispose()
        End If
        bitmapimage.Dispose()

        ISPUNI_LISTVIEW_SA_PROFILIMA("LUK")

        Utils.SetFocusToDwgView()

    End Sub
    ''' <summary>
    ''' Picks the Cijev object; On Error Resume Next at the top covers the whole handler, angle
    ''' conversion included.
    ''' </summary>
    Private Sub Button50_Click(sender As Object, e As EventArgs) Handles Button50.Click


        On Error Resume Next

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = mypalleteWD.NumericUpDown4.Value / 57.2957795
            KUT_V = mypalleteWD.NumericUpDown4.Value / 57.2957795
        End If

        mypalleteWD.Button46.Text = "Crtaj cijev"
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = False
        RadioButton13.Visible = False
        RadioButton14.Visible = False
        provjera_rb_a()

        ' RadioButton10 is checked after provjera_rb_a, so the pipe always starts with that option
        ' selected.
        RadioButton10.Checked = True
        mypalleteWD.Button50.BackColor = Color.LightSkyBlue
        mypalleteWD.Button50.UseVisualStyleBackColor = False
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True
        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True
        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True


        IME_OBJEKTA_3D = "Cijev"
        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0

        Dim sImageOriginal As String
        sImageOriginal = Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg"
        Dim bitmapimage As Image = ThumbnailReader.GetBitmap(sImageOriginal)
        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)

        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bitmapimage)
        Else
            mypalleteWD.ImageList1.Images(0) = bitmapimage
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

        If mypalleteWD.CheckBox1.Checked = True Then
            Dim bitmapimage2 As Image
            bitmapimage2 = Bitmap.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bitmapimage2)
            Else
                mypalleteWD.ImageList2.Images(0) = bitmapimage2
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bitmapimage2.Dispose()
        End If
        bitmapimage.Dispose()

        ISPUNI_LISTVIEW_SA_PROFILIMA("LUK")
        Utils.SetFocusToDwgView()

    End Sub
    ''' <summary>
    ''' Returns focus to the drawing and runs the ISSCADCOM40 command there.
    ''' </summary>
    Private Sub Button52_Click(sender As Object, e As EventArgs) Handles Button52.Click

        Utils.SetFocusToDwgView()

        Dim docCAD = Core.Application.DocumentManager.MdiActiveDocument
        If docCAD Is Nothing Then Exit Sub
        ' Two Escape characters (Chr(27)) cancel whatever command is running; the trailing space
        ' in the next string acts as Enter to start the command.
        docCAD.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        docCAD.SendStringToExecute("ISSCADCOM40 ", True, False, False)

    End Sub

    ''' <summary>
    ''' Lets the user pick a line and sets NumericUpDown4 to the line's angle reduced to within one
    ''' 45° sector.
    ''' </summary>
    Private Sub Button51_Click(sender As Object, e As EventArgs) Handles Button51.Click

        Utils.SetFocusToDwgView()

        Dim docCAD = Core.Application.DocumentManager.MdiActiveDocument
        If docCAD Is Nothing Then Exit Sub
        Dim dbCAD = docCAD.Database
        Dim ed As Editor = docCAD.Editor
        Dim EntOpts As PromptEntityOptions = New PromptEntityOptions(vbLf & "Oznacite liniju:")
        EntOpts.SetRejectMessage("Morate oznaciti liniju:" & vbCrLf)
        EntOpts.AddAllowedClass(GetType(Autodesk.AutoCAD.DatabaseServices.Line), True)
        ' GetRes is typed Object, so status and objectid below are resolved late bound at run
        ' time.
        Dim GetRes As Object = ed.GetEntity(EntOpts)

        Dim obj = GetRes.status

        If obj = PromptStatus.OK Then

            Using tran As Transaction = dbCAD.TransactionManager.StartTransaction

                ' ObjectId.GetObject opens the entity through the transaction just started, which
                ' is the top transaction.
                Dim SelectedEnt As Entity = GetRes.objectid.getobject(OpenMode.ForRead)
                If TypeOf (SelectedEnt) Is Autodesk.AutoCAD.DatabaseServices.Line Then
                    Dim myLine As Line = SelectedEnt
                    ' Only X and Y are used, so the angle is measured in the XY plane whatever the
                    ' Z values are.
                    Dim Pt1 As New Autodesk.AutoCAD.Geometry.Point2d(myLine.StartPoint.X, myLine.StartPoint.Y)
                    Dim Pt2 As New Autodesk.AutoCAD.Geometry.Point2d(myLine.EndPoint.X, myLine.EndPoint.Y)

                    ' Vector2d.Angle is measured from the X axis in the range 0 to 2π.
                    Dim kutlini As Double = Pt1.GetVectorTo(Pt2).Angle

                    ' The sectors below are each π/4 wide and subtract their lower bound, so
                    ' kut_zaokreta ends between 0 and 45°; an angle exactly on a sector boundary,
                    ' such as 0 or π/4, matches no range and keeps 0.
                    kut_zaokreta = 0

                    If kutlini > 0 And kutlini < 0.78539816 Then
                        kut_zaokreta = kutlini
                    End If
                    If kutlini > 0.78539816 And kutlini < Math.PI / 2 Then
                        kut_zaokreta = kutlini - 0.78539816
                    End If
                    ' Example: a line at 100° is about 1.7453 rad, falls in this sector, and gives
                    ' 1.7453 - 1.5708 = 0.1745 rad.
                    If kutlini > 1.57079633 And kutlini < 2.35619449 Then
                        kut_zaokreta = kutlini - 1.57079633
                    End If
                    If kutlini > 2.35619449 And kutlini < 3.14159265 Then
                        kut_zaokreta = kutlini - 2.35619449
                    End If
                    If kutlini > 3.14159265 And kutlini < 5 * Math.PI / 4 Then
                        kut_zaokreta = kutlini - 3.14159265
                    End If
                    If kutlini > 3.92699082 And kutlini < 4.71238898 Then
                        kut_zaokreta = kutlini - 3.92699082
                    End If
                    If kutlini > 4.71238898 And kutlini < 5.49778714 Then
                        kut_zaokreta = kutlini - 4.71238898
                    End If
                    If kutlini > 5.49778714 Then
                        kut_zaokreta = kutlini - 5.49778714
                    End If

                    ' Converted to whole degrees; the 100° example gives 10.
                    kut_stupnjevi = Math.Round(kut_zaokreta * 57.2957795, 0)


                    ' Setting the value raises NumericUpDown4.ValueChanged, which rotates the
                    ' previews and recomputes KUT_H or KUT_V from it.
                    mypalleteWD.NumericUpDown4.Value = kut_stupnjevi


                End If
            End Using

            ' The palette is shown again whether the pick succeeded, was cancelled or failed.
            Me.Show()

        ElseIf obj = PromptStatus.Cancel Then

            Me.Show()

        ElseIf obj = PromptStatus.Error Then

            Me.Show()

        End If

    End Sub
    ''' <summary>
    ''' Same logic as the handler further down, but without a Handles clause it is not bound to the
    ''' spinner's event in this file.
    ''' </summary>
    Private Sub NumericUpDown4_ValueChanged(sender As Object, e As EventArgs)

        If mypalleteWD.NumericUpDown4.Value = 360 Then
            mypalleteWD.NumericUpDown4.Value = 0
        End If

        If mypalleteWD.CheckBox1.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

            If kut_3D > 360 Then
                kut_3D = kut_3D - 360
            End If

            If kut_3D < -360 Then
                kut_3D = kut_3D + 360
            End If

            KUT_H = ((kut_3D * -1) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795

        End If

        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

            If kut_3D > 360 Then
                kut_3D = kut_3D - 360
            End If

            If kut_3D < -360 Then
                kut_3D = kut_3D + 360
            End If

            KUT_V = ((kut_3D * -1) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795


        End If

        Utils.SetFocusToDwgView()

    End Sub
    Private Sub RadioButton14_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton14.CheckedChanged

        Utils.SetFocusToDwgView()

    End Sub

    Private Sub RadioButton13_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton13.CheckedChanged

        Utils.SetFocusToDwgView()

    End Sub
    Private Sub RadioButton12_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton12.CheckedChanged

        Utils.SetFocusToDwgView()

    End Sub
    Private Sub RadioButton11_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton11.CheckedChanged

        Utils.SetFocusToDwgView()

    End Sub
    Private Sub RadioButton10_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton10.CheckedChanged

        Utils.SetFocusToDwgView()

    End Sub
    Private Sub Button53_Click(sender As Object, e As EventArgs) Handles Button53.Click

        SetFocus(Core.Application.MainWindow.Handle)

        Dim docCAD = Core.Application.DocumentManager.MdiActiveDocument
        If docCAD Is Nothing Then Exit Sub
        docCAD.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        docCAD.SendStringToExecute("ISSCADCOM42 ", True, False, False)


    End Sub
    ''' <summary>
    ''' Runs on every spinner change: it rotates the previews by kut_3D minus the spinner value and
    ''' stores the resulting angle in radians.
    ''' </summary>
    Private Sub NumericUpDown4_ValueChanged_1(sender As Object, e As EventArgs) Handles NumericUpDown4.ValueChanged

        ' 360 wraps to 0; setting Value raises this event again, so the nested call runs with 0
        ' and the outer call then continues with 0 as well.
        If mypalleteWD.NumericUpDown4.Value = 360 Then
            mypalleteWD.NumericUpDown4.Value = 0
        End If

        ' With CheckBox1 on, both previews rotate and only KUT_H changes; this reads Images(0) of
        ' both lists, so a pick handler must have filled them.
        If mypalleteWD.CheckBox1.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

            ' Each check shifts kut_3D by a single 360, so a value between 360 and 720 comes back
            ' into range but a larger one does not.
            If kut_3D > 360 Then
                kut_3D = kut_3D - 360
            End If

            If kut_3D < -360 Then
                kut_3D = kut_3D + 360
            End If

            ' With kut_3D at 0 and the spinner at 30, KUT_H = (0 + 30) / 57.2957795, about 0.5236
            ' rad.
            KUT_H = ((kut_3D * -1) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795

        End If

        ' With CheckBox2 on, only the second preview rotates and KUT_V changes; if both boxes are
        ' checked, PictureBox2 is rotated twice by the same angle.
        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

            If kut_3D > 360 Then
                kut_3D = kut_3D - 360
            End If

            If kut_3D < -360 Then
                kut_3D = kut_3D + 360
            End If

            KUT_V = ((kut_3D * -1) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795


        End If

        ' Focus goes back to the drawing so keyboard input after the spinner change reaches the
        ' drawing editor.
        Utils.SetFocusToDwgView()

    End Sub
End Class
