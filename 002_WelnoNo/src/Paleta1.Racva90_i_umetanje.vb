' Lets the user pick a 3D pipe fitting on the palette and then start its insertion in the active
' AutoCAD drawing. Buttons 40, 42, 43, 44 and 45 each run the same sequence for a different block
' name. They convert the palette angle to radians in KUT_H and KUT_V, set which radio buttons are
' offered, and highlight the clicked button. They store the block name in IME_OBJEKTA_3D, show its
' DWG thumbnail and optional PNG previews, and fill ListView2 with the profiles for the fitting
' family. ListView2 marks the chosen profile in orange. Button46 then cancels any running command
' and queues the insert command, which runs after the selection is left in these shared fields.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Internal.Utils
Imports System.EventArgs

Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Paleta1
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Selects the Racva_901 fitting, the only fitting here that shows radio buttons 10 to 13 and
    ''' hides 14.
    ''' </summary>
    Private Sub Button40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button40.Click

        ' NumericUpDown4 holds the angle in degrees, and 57.2957795 is degrees per radian, so
        ' KUT_H and KUT_V get radians: 45 becomes 45 / 57.2957795, about 0.7854. The zero branch
        ' gives the same 0 that the division would give.
        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
            KUT_V = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
        End If

        ' Puts the insert button's caption back to its default text each time a fitting is chosen.
        mypalleteWD.Button46.Text = "Ubaci objekt"

        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = True
        RadioButton14.Visible = False

        ' provjera_rb_a is called only after the visibility above is set, so it runs against the
        ' set of radio buttons this fitting offers.
        provjera_rb_a()

        ' The clicked button gets a fixed LightSkyBlue background. UseVisualStyleBackColor must be
        ' False for BackColor to show, and setting it True on the other fitting buttons returns
        ' them to the default look, so only one button appears selected.
        mypalleteWD.Button40.BackColor = Color.LightSkyBlue
        mypalleteWD.Button40.UseVisualStyleBackColor = False
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True

        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True

        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True

        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True

        ' The block name picks both image files below. Rotation and kut_3D go back to 0, so a new
        ' selection never inherits the angle of the previous fitting.
        IME_OBJEKTA_3D = "Racva_901"
        ROTACIJA_OBJEKTA_3D = 0.0
        kut_3D = 0

        ' Reads the thumbnail embedded in the fitting's DWG file. Putanja_Glavnog_Foldera is
        ' joined with no separator, so it has to end with one for the path to resolve.
        Dim bmp As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        ' The list is emptied and scaled to 100 by 100, so images placed in it are shown at that
        ' size.
        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)

        ' Right after Clear the count is 0, so the thumbnail is added at index 0, the slot the
        ' next lines read.
        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bmp)
        Else
            mypalleteWD.ImageList1.Images.Item(0) = bmp
        End If

        ' PictureBox1 gets the image as stored in ImageList1, not the bitmap read from disk.
        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

        ' kut_3D is 0 here, so the preview is turned by minus the palette angle: a value of 30
        ' passes -30.
        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

        ' With CheckBox1 on, a PNG of the same block name from the Slike folder also goes into
        ' PictureBox2, rotated by the same angle.
        If mypalleteWD.CheckBox1.Checked = True Then

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            ' img can be disposed here because PictureBox2 was given the list's Images(0), not img
            ' itself.
            img.Dispose()

        End If

        ' Fills the profile list for the "RACVA" family, which also clears any earlier orange
        ' mark.
        ISPUNI_LISTVIEW_SA_PROFILIMA("RACVA")

        ' With CheckBox2 on, the V1_ variant PNG replaces whatever the CheckBox1 step put in
        ' PictureBox2, because this block runs later. PictureBox1 is turned by a fixed 270 instead
        ' of the palette angle.
        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)
            mypalleteWD.PictureBox2.Visible = True
            ' IME_OBJEKTA_3D_2 holds the variant name, and IME_OBJEKTA_3D keeps the main block
            ' name.
            IME_OBJEKTA_3D_2 = "V1_Racva_901"
            ROTACIJA_OBJEKTA_3D = 0.0
            kut_3D = 0

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        ' Gives keyboard focus back to the drawing, so the user can keep working in AutoCAD
        ' without clicking into it.
        SetFocusToDwgView()

    End Sub

    ''' <summary>
    ''' Selects DLuk_451 and offers only radio buttons 10 to 12. In every other step it matches the
    ''' Button40 handler.
    ''' </summary>
    Private Sub Button42_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button42.Click

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
            KUT_V = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
        End If

        mypalleteWD.Button46.Text = "Ubaci objekt"

        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = False
        RadioButton14.Visible = False

        provjera_rb_a()

        mypalleteWD.Button42.BackColor = Color.LightSkyBlue
        mypalleteWD.Button42.UseVisualStyleBackColor = False
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True

        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True

        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True

        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True

        ' Block name that selects both this fitting's thumbnail and its PNG.
        IME_OBJEKTA_3D = "DLuk_451"
        ROTACIJA_OBJEKTA_3D = 0.0
        kut_3D = 0

        Dim bmp As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)

        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bmp)
        Else
            mypalleteWD.ImageList1.Images.Item(0) = bmp
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

        If mypalleteWD.CheckBox1.Checked = True Then

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        ' Unlike the other fitting buttons in this file, this one fills the list with the "LUK"
        ' family.
        ISPUNI_LISTVIEW_SA_PROFILIMA("LUK")

        ' Both checkboxes on leaves the V1_DLuk_451 image in PictureBox2 and PictureBox1 turned by
        ' 270.
        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)
            mypalleteWD.PictureBox2.Visible = True
            IME_OBJEKTA_3D_2 = "V1_DLuk_451"
            ROTACIJA_OBJEKTA_3D = 0.0
            kut_3D = 0

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        SetFocusToDwgView()

    End Sub

    ''' <summary>
    ''' Selects R_Luk_451 and offers radio buttons 10 to 12, the same set as Button42.
    ''' </summary>
    Private Sub Button43_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button43.Click

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
            KUT_V = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
        End If

        mypalleteWD.Button46.Text = "Ubaci objekt"

        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = False
        RadioButton14.Visible = False

        provjera_rb_a()

        mypalleteWD.Button43.BackColor = Color.LightSkyBlue
        mypalleteWD.Button43.UseVisualStyleBackColor = False
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True

        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True

        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button42.UseVisualStyleBackColor = True

        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True

        ' This name is used for the DWG thumbnail and the CheckBox1 PNG, and V1_R_Luk_451 is used
        ' for the CheckBox2 variant.
        IME_OBJEKTA_3D = "R_Luk_451"
        ROTACIJA_OBJEKTA_3D = 0.0
        kut_3D = 0

        Dim bmp As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)

        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bmp)
        Else
            mypalleteWD.ImageList1.Images.Item(0) = bmp
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

        If mypalleteWD.CheckBox1.Checked = True Then

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        ' The profile list for this fitting is filled from the "RACVA" family.
        ISPUNI_LISTVIEW_SA_PROFILIMA("RACVA")

        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)
            mypalleteWD.PictureBox2.Visible = True
            IME_OBJEKTA_3D_2 = "V1_R_Luk_451"
            ROTACIJA_OBJEKTA_3D = 0.0
            kut_3D = 0

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        SetFocusToDwgView()

    End Sub

    ''' <summary>
    ''' Selects DRacva_45. This handler and Button45 are the only ones that show all five radio
    ''' buttons, 10 to 14.
    ''' </summary>
    Private Sub Button44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button44.Click

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
            KUT_V = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
        End If

        mypalleteWD.Button46.Text = "Ubaci objekt"
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = True
        RadioButton14.Visible = True

        provjera_rb_a()

        mypalleteWD.Button44.BackColor = Color.LightSkyBlue
        mypalleteWD.Button44.UseVisualStyleBackColor = False
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True

        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True

        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True

        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True

        ' Block name for the 45 fitting. Its variant preview is V1_DRacva_45.
        IME_OBJEKTA_3D = "DRacva_45"
        ROTACIJA_OBJEKTA_3D = 0.0
        kut_3D = 0

        Dim bmp As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)

        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bmp)
        Else
            mypalleteWD.ImageList1.Images.Item(0) = bmp
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)

        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

        If mypalleteWD.CheckBox1.Checked = True Then

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        ' Like Button40, Button43 and Button45, this handler fills the list with the "RACVA"
        ' family.
        ISPUNI_LISTVIEW_SA_PROFILIMA("RACVA")

        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)
            mypalleteWD.PictureBox2.Visible = True
            IME_OBJEKTA_3D_2 = "V1_DRacva_45"
            ROTACIJA_OBJEKTA_3D = 0.0
            kut_3D = 0

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        SetFocusToDwgView()

    End Sub

    ''' <summary>
    ''' Selects DRacva_90 with all five radio buttons visible. Apart from the names, it is the same
    ''' as the Button44 handler.
    ''' </summary>
    Private Sub Button45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button45.Click

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
            KUT_V = CDbl(mypalleteWD.NumericUpDown4.Value) / 57.2957795
        End If

        mypalleteWD.Button46.Text = "Ubaci objekt"
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = True
        RadioButton14.Visible = True

        provjera_rb_a()

        mypalleteWD.Button45.BackColor = Color.LightSkyBlue
        mypalleteWD.Button45.UseVisualStyleBackColor = False
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button41.UseVisualStyleBackColor = True

        mypalleteWD.Button40.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button44.UseVisualStyleBackColor = True

        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True

        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True

        ' Block name for the 90 fitting, shared by the thumbnail lookup and the CheckBox1 PNG.
        IME_OBJEKTA_3D = "DRacva_90"
        ROTACIJA_OBJEKTA_3D = 0.0
        kut_3D = 0

        Dim bmp As Image = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)

        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bmp)
        Else
            mypalleteWD.ImageList1.Images.Item(0) = bmp
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

        If mypalleteWD.CheckBox1.Checked = True Then

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)

            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        ISPUNI_LISTVIEW_SA_PROFILIMA("RACVA")

        ' The variant V1_DRacva_90 is shown only when CheckBox2 is on, and it then overrides the
        ' CheckBox1 preview.
        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)
            mypalleteWD.PictureBox2.Visible = True

            IME_OBJEKTA_3D_2 = "V1_DRacva_90"
            ROTACIJA_OBJEKTA_3D = 0.0
            kut_3D = 0

            Dim img As Image = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)

            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(img)
            Else
                mypalleteWD.ImageList2.Images.Item(0) = img
            End If

            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            img.Dispose()

        End If

        SetFocusToDwgView()

    End Sub

    ''' <summary>
    ''' Marks the chosen profile row in ListView2 by giving its first cell an orange background.
    ''' </summary>
    Private Sub ListView2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged

        ' WinForms also raises SelectedIndexChanged when the old row is deselected and nothing is
        ' selected yet. In that case the handler stops and the highlighted profile stays.
        On Error Resume Next

        ' n1 holds the selected row index, and nn is the loop counter over all rows.
        Dim n1 As Integer, nn As Integer

        If mypalleteWD.ListView2.SelectedItems.Count = 0 Then Exit Sub

        ' Every row is first reset to the system window color, so only one row stays orange after
        ' a new pick.
        For nn = 0 To mypalleteWD.ListView2.Items.Count - 1
            mypalleteWD.ListView2.Items(nn).SubItems(0).BackColor = SystemColors.Window
        Next

        ' Takes the first selected item. With several rows selected, only that one is marked.
        n1 = mypalleteWD.ListView2.SelectedItems.Item(0).Index

        ' Only the first cell, SubItems(0), is colored, not the whole row.
        mypalleteWD.ListView2.Items(n1).SubItems(0).BackColor = Color.Orange
        ' Focus returns to the drawing after each pick, as it does after the fitting buttons.
        SetFocusToDwgView()


    End Sub

    ''' <summary>
    ''' Starts inserting the selected fitting by sending a command string to the active drawing.
    ''' </summary>
    Private Sub Button46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button46.Click


        ' Focus moves to the drawing before the command is queued, so it goes to the drawing
        ' window and not the palette.
        SetFocusToDwgView()

        Dim ThisDrawing As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' With no drawing open there is no document to send to, so the click does nothing.
        If ThisDrawing Is Nothing Then Exit Sub

        ' Chr(27) twice sends two Escape keystrokes, which cancel any command or nested prompt
        ' still active before the new one starts.
        ThisDrawing.SendStringToExecute(Chr(27) & Chr(27), True, False, False)

        ' The trailing space acts as Enter and submits the command name. The arguments activate
        ' the document, leave inactive documents alone and suppress echo. The command is queued
        ' and runs only after this handler returns.
        ThisDrawing.SendStringToExecute("ISSCADCOM41 ", True, False, False)

    End Sub


End Class
