' Event handlers of the palette that drive two preview pictures of a 3D block: choosing a shape,
' stepping through its variants and turning it in 45-degree steps. They share state kept outside
' these methods. IME_OBJEKTA_3D and IME_OBJEKTA_3D_2 name the blocks whose files are loaded,
' kut_3D holds the preview angle in degrees, and KUT_H and KUT_V hold angles in radians. A shape
' button marks itself by setting UseVisualStyleBackColor to False, and Button38 and Button47 read
' those flags and the names to decide what to change. Each preview is reloaded from files under
' Putanja_Glavnog_Foldera, a .dwg thumbnail for PictureBox1 and a .png for PictureBox2. Each is
' handed to rotacija_PICTUREBOX1 or rotacija_PICTUREBOX2 with its angle minus NumericUpDown4.
Imports Autodesk.AutoCAD.Internal
Partial Public Class Paleta1
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Turns the current shape by 45 degrees. Each ticked check box adds its own 45, so with both
    ''' ticked kut_3D grows by 90 per click. CheckBox1 redraws both previews and sets KUT_H;
    ''' CheckBox2 redraws only PictureBox2 and sets KUT_V.
    ''' </summary>
    Private Sub Button38_Click(sender As Object, e As EventArgs) Handles Button38.Click

        ' If Button49 or Button50 is the highlighted shape, nothing is turned and the click only
        ' returns focus to the drawing.
        If Not (mypalleteWD.Button49.UseVisualStyleBackColor = False Or mypalleteWD.Button50.UseVisualStyleBackColor = False) Then
            If mypalleteWD.CheckBox1.Checked = True Then
                kut_3D = kut_3D + 45
                ' The previews get the angle before it is wrapped, e.g. kut_3D 0 and
                ' NumericUpDown4 10 gives 45 - 10 = 35.
                rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))

                rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
                ' Wrapping keeps kut_3D near the -360 to 360 range: 360 + 45 = 405 becomes 45,
                ' while exactly 360 is kept as it is.
                If kut_3D > 360 Then
                    kut_3D = kut_3D - 360
                End If
                If kut_3D < -360 Then
                    kut_3D = kut_3D + 360
                End If
                ' The negated preview angle plus the offset is divided by 57.2957795, the degrees
                ' in one radian. With kut_3D 45 and offset 10, (-45 + 10) / 57.2957795 ≈ -0.611.
                KUT_H = ((kut_3D * -1) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795
            End If
            If mypalleteWD.CheckBox2.Checked = True Then
                ' When CheckBox1 was also ticked, kut_3D was already advanced above, so this adds
                ' a second 45.
                kut_3D = kut_3D + 45
                rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
                If kut_3D > 360 Then
                    kut_3D = kut_3D - 360
                End If
                If kut_3D < -360 Then
                    kut_3D = kut_3D + 360
                End If
                KUT_V = ((kut_3D * -1) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795
            End If
        End If
        Utils.SetFocusToDwgView()
    End Sub

    ''' <summary>
    ''' Steps to the next variant of the current block. A Sifon with CheckBox1 ticked cycles its
    ''' numeric suffix 1 to 5 and back to 1. Any other block flips the last character between 1 and
    ''' 2, in IME_OBJEKTA_3D for CheckBox1 and in IME_OBJEKTA_3D_2 for CheckBox2. A name ending in
    ''' any other character is left unchanged and its files are simply reloaded.
    ''' </summary>
    Private Sub Button47_Click(sender As Object, e As EventArgs) Handles Button47.Click
        If (IME_OBJEKTA_3D = "Sifon_1" Or IME_OBJEKTA_3D = "Sifon_2" Or IME_OBJEKTA_3D = "Sifon_3" Or IME_OBJEKTA_3D = "Sifon_4" Or IME_OBJEKTA_3D = "Sifon_5") AndAlso mypalleteWD.CheckBox1.Checked = True Then
            ' The suffix is read once, before any branch changes the name. So only one of the
            ' following If blocks fires, even though they are not chained with ElseIf.
            Dim poredak As String = Strings.Right(IME_OBJEKTA_3D, 1)
            If poredak = "1" Then

                IME_OBJEKTA_3D = Strings.Left(IME_OBJEKTA_3D, IME_OBJEKTA_3D.Length - 1) & "2"
                ' The visible radio buttons depend on the new variant. Variants 2 to 4 show
                ' RadioButton10 to 12, variant 5 adds RadioButton13, and variant 1 shows only
                ' RadioButton10 and 11. provjera_rb_a then runs against that set.
                RadioButton10.Visible = True
                RadioButton11.Visible = True
                RadioButton12.Visible = True
                RadioButton13.Visible = False
                RadioButton14.Visible = False
                provjera_rb_a()
            End If
            If poredak = "2" Then

                IME_OBJEKTA_3D = Strings.Left(IME_OBJEKTA_3D, IME_OBJEKTA_3D.Length - 1) & "3"
                RadioButton10.Visible = True
                RadioButton11.Visible = True
                RadioButton12.Visible = True
                RadioButton13.Visible = False
                RadioButton14.Visible = False
                provjera_rb_a()
            End If
            If poredak = "3" Then
                IME_OBJEKTA_3D = Strings.Left(IME_OBJEKTA_3D, IME_OBJEKTA_3D.Length - 1) & "4"
                RadioButton10.Visible = True
                RadioButton11.Visible = True
                RadioButton12.Visible = True
                RadioButton13.Visible = False
                RadioButton14.Visible = False
                provjera_rb_a()
            End If
            If poredak = "4" Then

                IME_OBJEKTA_3D = Strings.Left(IME_OBJEKTA_3D, IME_OBJEKTA_3D.Length - 1) & "5"
                RadioButton10.Visible = True
                RadioButton11.Visible = True
                RadioButton12.Visible = True
                RadioButton13.Visible = True
                RadioButton14.Visible = False
                provjera_rb_a()
            End If
            If poredak = "5" Then
                IME_OBJEKTA_3D = Strings.Left(IME_OBJEKTA_3D, IME_OBJEKTA_3D.Length - 1) & "1"
                RadioButton10.Visible = True
                RadioButton11.Visible = True
                RadioButton12.Visible = False
                RadioButton13.Visible = False
                RadioButton14.Visible = False
                provjera_rb_a()
            End If
            ' The folder path is joined to the rest with no separator, so Putanja_Glavnog_Foldera
            ' must end with one. The thumbnail is read from the block's .dwg under
            ' 3D_Blokovi\Picturebox1.
            Dim image12 As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")
            ' Clearing first leaves the new thumbnail at index 0, which is the one shown and
            ' rotated. ImageList scales it to the 100 by 100 ImageSize.
            mypalleteWD.ImageList1.Images.Clear()
            mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList1.Images.Count = 0 Then
                mypalleteWD.ImageList1.Images.Add(image12)
            Else
                mypalleteWD.ImageList1.Images.Item(0) = image12
            End If

            mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))

            ' This is always true here, because the outer condition already requires CheckBox1.
            If mypalleteWD.CheckBox1.Checked = True Then
                ' The .png comes from 3D_Blokovi/Slike, written with forward slashes, unlike the
                ' .dwg path.
                Dim image13 As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
                mypalleteWD.ImageList2.Images.Clear()
                mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
                If mypalleteWD.ImageList2.Images.Count = 0 Then
                    mypalleteWD.ImageList2.Images.Add(image13)
                Else
                    mypalleteWD.ImageList2.Images.Item(0) = image13
                End If
                mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
                rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
                ' PictureBox2 was given ImageList2.Images(0), not image13, before image13 is
                ' disposed.
                image13.Dispose()

                ' Leaving here skips the SetFocusToDwgView call at the end, so the Sifon path does
                ' not return focus to the drawing.
                Exit Sub
            End If
        Else
            If mypalleteWD.CheckBox1.Checked = True Then
                ' A Sifon reaches this branch only with CheckBox1 unticked, so for it only the
                ' CheckBox2 block below can run.
                Dim poredak As String = Strings.Right(IME_OBJEKTA_3D, 1)

                ' Example: Luk_901 becomes Luk_902 and back again. Revizija ends in a letter and
                ' is reloaded unchanged.
                If poredak = "1" Then
                    IME_OBJEKTA_3D = Strings.Left(IME_OBJEKTA_3D, IME_OBJEKTA_3D.Length - 1) & "2"
                End If
                If poredak = "2" Then
                    IME_OBJEKTA_3D = Strings.Left(IME_OBJEKTA_3D, IME_OBJEKTA_3D.Length - 1) & "1"
                End If

                Dim image12 As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")
                mypalleteWD.ImageList1.Images.Clear()
                mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
                If mypalleteWD.ImageList1.Images.Count = 0 Then
                    mypalleteWD.ImageList1.Images.Add(image12)
                Else
                    mypalleteWD.ImageList1.Images.Item(0) = image12
                End If
                mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

                rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))

                Dim image13 As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
                mypalleteWD.ImageList2.Images.Clear()
                mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
                If mypalleteWD.ImageList2.Images.Count = 0 Then
                    mypalleteWD.ImageList2.Images.Add(image13)
                Else
                    mypalleteWD.ImageList2.Images.Item(0) = image13
                End If
                mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
                rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
                image13.Dispose()
            End If

            ' This runs after the CheckBox1 block. With both boxes ticked, the PictureBox2 image
            ' loaded there is replaced by the IME_OBJEKTA_3D_2 image, and IME_OBJEKTA_3D may be
            ' overwritten below.
            If mypalleteWD.CheckBox2.Checked = True Then
                Dim poredak As String = Strings.Right(IME_OBJEKTA_3D_2, 1)
                If poredak = "1" Then

                    IME_OBJEKTA_3D_2 = Strings.Left(IME_OBJEKTA_3D_2, IME_OBJEKTA_3D_2.Length - 1) & "2"
                End If
                If poredak = "2" Then

                    IME_OBJEKTA_3D_2 = Strings.Left(IME_OBJEKTA_3D_2, IME_OBJEKTA_3D_2.Length - 1) & "1"
                End If


                Dim image13 As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")
                mypalleteWD.ImageList2.Images.Clear()
                mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
                If mypalleteWD.ImageList2.Images.Count = 0 Then
                    mypalleteWD.ImageList2.Images.Add(image13)
                Else
                    mypalleteWD.ImageList2.Images.Item(0) = image13

                End If
                mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
                ' PictureBox2 follows the current kut_3D, while PictureBox1 below gets a fixed
                ' angle per variant.
                rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
                image13.Dispose()


                ' poredakvidljivo is the angle for PictureBox1 that matches the new view variant:
                ' 270 for the variant ending in 1, otherwise 0, or 315 for the Luk_451 case. The
                ' checks use the already flipped name. For example, V1_Luk_901 becomes V1_Luk_902,
                ' so Luk_902 is chosen with angle 0.
                Dim poredakvidljivo As Double = (0)
                If mypalleteWD.Button34.UseVisualStyleBackColor = False Then
                    ' Both branches pick Luk_451; only the angle differs, 270 or 315.
                    If IME_OBJEKTA_3D_2 = "V1_Luk_451" Then
                        IME_OBJEKTA_3D = "Luk_451"
                        poredakvidljivo = 270
                    Else
                        IME_OBJEKTA_3D = "Luk_451"
                        poredakvidljivo = 315
                    End If

                End If

                If mypalleteWD.Button39.UseVisualStyleBackColor = False Then
                    If IME_OBJEKTA_3D_2 = "V1_Luk_901" Then
                        IME_OBJEKTA_3D = "Luk_901"
                        poredakvidljivo = 270
                    Else
                        IME_OBJEKTA_3D = "Luk_902"
                        poredakvidljivo = 0
                    End If
                End If

                If mypalleteWD.Button40.UseVisualStyleBackColor = False Then
                    If IME_OBJEKTA_3D_2 = "V1_Racva_901" Then
                        IME_OBJEKTA_3D = "Racva_901"
                        poredakvidljivo = 270
                    Else
                        IME_OBJEKTA_3D = "Racva_902"
                        poredakvidljivo = 0
                    End If
                End If

                If mypalleteWD.Button42.UseVisualStyleBackColor = False Then
                    If IME_OBJEKTA_3D_2 = "V1_DLuk_451" Then
                        IME_OBJEKTA_3D = "DLuk_451"
                        poredakvidljivo = 270
                    Else
                        IME_OBJEKTA_3D = "DLuk_452"
                        poredakvidljivo = 0
                    End If
                End If

                If mypalleteWD.Button43.UseVisualStyleBackColor = False Then
                    If IME_OBJEKTA_3D_2 = "V1_R_Luk_451" Then
                        IME_OBJEKTA_3D = "R_Luk_451"
                        poredakvidljivo = 270
                    Else
                        IME_OBJEKTA_3D = "R_Luk_452"
                        poredakvidljivo = 0
                    End If
                End If

                ' PictureBox1 is reloaded only when one of these five shape buttons is
                ' highlighted. Otherwise it keeps whatever the CheckBox1 block loaded.
                If mypalleteWD.Button34.UseVisualStyleBackColor = False Or mypalleteWD.Button39.UseVisualStyleBackColor = False Or mypalleteWD.Button40.UseVisualStyleBackColor = False Or mypalleteWD.Button42.UseVisualStyleBackColor = False Or mypalleteWD.Button43.UseVisualStyleBackColor = False Then
                    Dim image12 As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

                    mypalleteWD.ImageList1.Images.Clear()
                    mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
                    If mypalleteWD.ImageList1.Images.Count = 0 Then
                        mypalleteWD.ImageList1.Images.Add(image12)
                    Else
                        mypalleteWD.ImageList1.Images.Item(0) = image12
                    End If
                    mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
                    ' The rotation uses the fixed variant angle, not kut_3D. An angle of 270 with
                    ' offset 10 passes 260.
                    rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), CInt(poredakvidljivo - mypalleteWD.NumericUpDown4.Value))
                End If

            End If

            ' Only the non-Sifon path returns focus to the drawing here.
            Utils.SetFocusToDwgView()
        End If
    End Sub

    ''' <summary>
    ''' Selects the Luk_451 shape. It sets both radian angles from the offset, highlights this
    ''' button and clears the other shape flags. It then zeroes the preview angle, loads the
    ''' previews and fills the LUK profile list. With CheckBox2 ticked, PictureBox2 shows V1_Luk_451
    ''' and PictureBox1 gets 270, the same pair Button47 picks for that variant.
    ''' </summary>
    Private Sub Button34_Click(sender As Object, e As EventArgs) Handles Button34.Click

        ' The offset in degrees is converted to radians, e.g. 90 / 57.2957795 ≈ 1.5708. A zero
        ' offset gives 0 either way.
        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = (CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795
            KUT_V = (CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795
        End If


        mypalleteWD.Button46.Text = "Ubaci objekt"
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = False
        RadioButton14.Visible = False
        provjera_rb_a()

        ' UseVisualStyleBackColor False is the selection flag read by Button38 and Button47. After
        ' this, Button34 is the only one of the listed buttons with the flag False.
        mypalleteWD.Button34.BackColor = System.Drawing.Color.LightSkyBlue
        mypalleteWD.Button34.UseVisualStyleBackColor = False
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True
        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True
        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True
        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True


        IME_OBJEKTA_3D = "Luk_451"

        ' With kut_3D reset, the preview angle below is just minus the offset, e.g. offset 10
        ' passes -10.
        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0

        Dim image12 As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")
        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(image12)
        Else
            mypalleteWD.ImageList1.Images.Item(0) = image12
        End If
        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
        If mypalleteWD.CheckBox1.Checked = True Then
            Dim image13 As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(image13)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = image13
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
            image13.Dispose()
        End If
        ISPUNI_LISTVIEW_SA_PROFILIMA("LUK")

        If mypalleteWD.CheckBox2.Checked = True Then
            ' 270 is handed to rotacija_PICTUREBOX1 for the thumbnail already loaded, without
            ' subtracting the offset.
            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)

            mypalleteWD.PictureBox2.Visible = True
            IME_OBJEKTA_3D_2 = "V1_Luk_451"
            ROTACIJA_OBJEKTA_3D = 0
            kut_3D = 0

            ' ImageList2 is refilled with the V1 image, which replaces any image the CheckBox1
            ' step loaded just above.
            Dim image13 As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(image13)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = image13

            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
            image13.Dispose()

        End If

        Utils.SetFocusToDwgView()
    End Sub

    ''' <summary>
    ''' Runs the same steps as Button34 for the Revizija block and its V1_Revizija image, but
    ''' highlights Button36. The profile list is still filled with the LUK group.
    ''' </summary>
    Private Sub Button36_Click(sender As Object, e As EventArgs) Handles Button36.Click

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = (CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795
            KUT_V = (CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795
        End If


        mypalleteWD.Button46.Text = "Ubaci objekt"
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = False
        RadioButton14.Visible = False
        provjera_rb_a()

        mypalleteWD.Button36.BackColor = System.Drawing.Color.LightSkyBlue
        mypalleteWD.Button36.UseVisualStyleBackColor = False
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True
        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True
        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True
        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True


        ' Revizija ends in a letter, so Button47 reloads it without changing its name.
        IME_OBJEKTA_3D = "Revizija"

        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0

        Dim image12 As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(image12)
        Else
            mypalleteWD.ImageList1.Images.Item(0) = image12
        End If
        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
        If mypalleteWD.CheckBox1.Checked = True Then
            Dim image13 As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(image13)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = image13
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
            image13.Dispose()
        End If
        ISPUNI_LISTVIEW_SA_PROFILIMA("LUK")

        If mypalleteWD.CheckBox2.Checked = True Then
            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)

            mypalleteWD.PictureBox2.Visible = True
            ' The V1 image is loaded with angle kut_3D minus the offset, and kut_3D is 0 here, so
            ' PictureBox2 shows only the offset.
            IME_OBJEKTA_3D_2 = "V1_Revizija"
            ROTACIJA_OBJEKTA_3D = 0
            kut_3D = 0
            Dim image13 As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(image13)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = image13

            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), CInt(kut_3D - mypalleteWD.NumericUpDown4.Value))
            image13.Dispose()
        End If

        Utils.SetFocusToDwgView()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub

End Class
