' Handles choosing a 3D fitting block on the palette and showing its two preview images. Clicking
' a fitting button (Button35, Button41 and Button39 here) marks it as the single selection by
' turning off UseVisualStyleBackColor and stores its block name in the shared IME_OBJEKTA_3D. It
' also resets the rotation globals and turns the NumericUpDown4 angle in degrees into the radian
' angles KUT_H and KUT_V. CheckBox1 and CheckBox2 act as two exclusive view modes: the first shows
' a PNG of the same block in PictureBox2, the second a V1_ image named by IME_OBJEKTA_3D_2, with
' the DWG thumbnail turned 270 degrees. The DWG thumbnail goes into ImageList1 and PictureBox1,
' and apart from the early exit in CheckBox2_Click every handler hands keyboard focus back to the
' drawing view.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports Autodesk.AutoCAD.Internal


Partial Public Class Paleta1
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Re-applies the first view mode to whichever fitting button is currently highlighted.
    ''' </summary>
    Private Sub CheckBox1_Click(sender As Object, e As EventArgs) Handles CheckBox1.Click
        ' Forces the pair into a fixed state even if the click just cleared CheckBox1, so clicking
        ' it again cannot switch the mode off.
        mypalleteWD.CheckBox1.Checked = True
        mypalleteWD.CheckBox2.Checked = False
        ' Always true after the line above, so this block runs on every click.
        If mypalleteWD.CheckBox1.Checked = True Then
            ' A button counts as selected when UseVisualStyleBackColor is False. The checks run in
            ' this fixed order and each match overwrites the name, so if several buttons were
            ' flagged the last match wins. If none is flagged, IME_OBJEKTA_3D keeps its previous
            ' value.
            If mypalleteWD.Button34.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Luk_451"

            End If
            If mypalleteWD.Button36.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Revizija"

            End If

            If mypalleteWD.Button35.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Racva_451"

            End If
            If mypalleteWD.Button41.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Redukcija"

            End If

            If mypalleteWD.Button39.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Luk_901"

            End If

            If mypalleteWD.Button40.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Racva_901"

            End If
            If mypalleteWD.Button42.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "DLuk_451"

            End If
            If mypalleteWD.Button43.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "R_Luk_451"

            End If
            If mypalleteWD.Button44.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "DRacva_45"

            End If
            If mypalleteWD.Button45.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "DRacva_90"

            End If

            ' Button48 maps to Sifon_1 only in this mode; CheckBox2_Click refuses the second mode
            ' while it is selected.
            If mypalleteWD.Button48.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Sifon_1"

            End If
            If mypalleteWD.Button49.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Spojnica"

            End If

            If mypalleteWD.Button50.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Cijev"

            End If

            ' Choosing the view discards any rotation built up earlier, so the previews and KUT_H
            ' start from the NumericUpDown4 angle alone.
            ROTACIJA_OBJEKTA_3D = 0
            kut_3D = 0


            Dim bmp As Image = Nothing
            ' The left preview is the thumbnail stored in the block's DWG file under
            ' 3D_Blokovi\Picturebox1, read through ThumbnailReader.
            bmp = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

            ' Clear leaves the list empty, so the Add branch places the image at index 0;
            ' ImageList scales every added image to the 100 x 100 ImageSize.
            mypalleteWD.ImageList1.Images.Clear()
            mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList1.Images.Count = 0 Then
                mypalleteWD.ImageList1.Images.Add(bmp)
            Else
                mypalleteWD.ImageList1.Images(0) = bmp
            End If


            ' The rotation helper gets kut_3D minus the spinner value in degrees; with kut_3D
            ' reset to 0 and NumericUpDown4 at 45 it receives -45.
            mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)

            ' Removes at most one full turn, which keeps kut_3D within -360..360 for values up to
            ' two turns away.
            If kut_3D > 360 Then
                kut_3D = kut_3D - 360
            End If

            If kut_3D < -360 Then
                kut_3D = kut_3D + 360
            End If

            ' Dividing by 57.2957795 (180/π) converts degrees to radians: KUT_H = (spinner -
            ' kut_3D) / 57.2957795, so kut_3D = 0 and a spinner of 90 give about 1.5708.
            KUT_H = ((kut_3D * (-1)) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795


            Dim bmp1 As Image = Nothing
            ' The right preview is a PNG with the same block name under 3D_Blokovi/Slike;
            ' Image.FromFile keeps the file open until the image is disposed.
            bmp1 = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bmp1)
            Else
                mypalleteWD.ImageList2.Images(0) = bmp1
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)


            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            ' ImageList holds its own copy of each added image and PictureBox2 shows that copy, so
            ' disposing the loaded file image here releases the file without clearing the preview.
            bmp1.Dispose()

            If kut_3D > 360 Then
                kut_3D = kut_3D - 360
            End If

            If kut_3D < -360 Then
                kut_3D = kut_3D + 360
            End If

            ' KUT_V is derived for the second preview by the same formula KUT_H used for the
            ' first.
            KUT_V = ((kut_3D * (-1)) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795


        End If
        ' Moves keyboard focus from the palette back to the drawing window so further input goes
        ' to AutoCAD.
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()


    End Sub

    ''' <summary>
    ''' No body; the Click handlers set Checked themselves, and the CheckedChanged events this
    ''' raises trigger nothing here.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
    End Sub

    Private Sub CheckBox2_Click(sender As Object, e As EventArgs) Handles CheckBox2.Click
        ' The cascade below has no case for Button48 (Sifon_1), so with that fitting selected the
        ' click is undone: CheckBox1 is restored and nothing is reloaded or refocused.
        If mypalleteWD.Button48.UseVisualStyleBackColor = False Then
            mypalleteWD.CheckBox1.Checked = True
            mypalleteWD.CheckBox2.Checked = False
            Exit Sub
        End If
        mypalleteWD.CheckBox2.Checked = True
        mypalleteWD.CheckBox1.Checked = False

        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0
        ' Rotation for the DWG thumbnail in this mode; it stays 0 when no button matches, and
        ' Spojnica and Cijev set 0 explicitly.
        Dim ugao_rot As Double = 0
        If mypalleteWD.CheckBox2.Checked = True Then
            mypalleteWD.PictureBox2.Visible = True

            ' Each selected fitting gives two names: the block for the thumbnail and a V1_ image
            ' for the right preview. The thumbnail angle is a fixed 270 degrees that does not
            ' depend on NumericUpDown4.
            If mypalleteWD.Button34.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D_2 = "V1_Luk_451"
                IME_OBJEKTA_3D = "Luk_451"

                ugao_rot = 270

            End If
            If mypalleteWD.Button36.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D_2 = "V1_Revizija"
                IME_OBJEKTA_3D = "Revizija"

                ugao_rot = 270

            End If

            If mypalleteWD.Button35.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Racva_451"
                IME_OBJEKTA_3D_2 = "V1_Racva_45"

                ugao_rot = 270

            End If

            If mypalleteWD.Button41.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "Redukcija"
                IME_OBJEKTA_3D_2 = "V1_Redukcija"

                ugao_rot = 270

            End If

            If mypalleteWD.Button39.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D_2 = "V1_Luk_901"
                IME_OBJEKTA_3D = "Luk_901"

                ugao_rot = 270

            End If

            If mypalleteWD.Button40.UseVisualStyleBackColor = False Then

                IME_OBJEKTA_3D = "Racva_901"
                IME_OBJEKTA_3D_2 = "V1_Racva_901"

                ugao_rot = 270

            End If

            If mypalleteWD.Button42.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D_2 = "V1_DLuk_451"
                IME_OBJEKTA_3D = "DLuk_451"

                ugao_rot = 270

            End If
            If mypalleteWD.Button43.UseVisualStyleBackColor = False Then

                IME_OBJEKTA_3D_2 = "V1_R_Luk_451"
                IME_OBJEKTA_3D = "R_Luk_451"

                ugao_rot = 270

            End If

            If mypalleteWD.Button44.UseVisualStyleBackColor = False Then

                IME_OBJEKTA_3D = "DRacva_45"
                IME_OBJEKTA_3D_2 = "V1_DRacva_45"

                ugao_rot = 270

            End If

            If mypalleteWD.Button45.UseVisualStyleBackColor = False Then
                IME_OBJEKTA_3D = "DRacva_90"
                IME_OBJEKTA_3D_2 = "V1_DRacva_90"
                ugao_rot = 270

            End If

            ' Spojnica and Cijev use the same image name for both previews and leave the thumbnail
            ' unrotated.
            If mypalleteWD.Button49.UseVisualStyleBackColor = False Then

                IME_OBJEKTA_3D = "Spojnica"
                IME_OBJEKTA_3D_2 = "Spojnica"
                ugao_rot = 0

            End If


            If mypalleteWD.Button50.UseVisualStyleBackColor = False Then

                IME_OBJEKTA_3D = "Cijev"
                IME_OBJEKTA_3D_2 = "Cijev"
                ugao_rot = 0

            End If


            Dim bmp As Image = Nothing
            bmp = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

            mypalleteWD.ImageList1.Images.Clear()
            mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList1.Images.Count = 0 Then
                mypalleteWD.ImageList1.Images.Add(bmp)
            Else
                mypalleteWD.ImageList1.Images(0) = bmp
            End If


            mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
            ' Unlike the first mode, the thumbnail rotation ignores the spinner and uses ugao_rot,
            ' e.g. 270 when Racva_451 is selected.
            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), ugao_rot)

            Dim bmp1 As Image = Nothing
            ' The right preview is loaded by IME_OBJEKTA_3D_2, while the thumbnail above used
            ' IME_OBJEKTA_3D.
            bmp1 = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bmp1)
            Else
                mypalleteWD.ImageList2.Images(0) = bmp1
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)


            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bmp1.Dispose()

            If kut_3D > 360 Then
                kut_3D = kut_3D - 360
            End If

            If kut_3D < -360 Then
                kut_3D = kut_3D + 360
            End If

            ' Only KUT_V is refreshed in this mode; KUT_H keeps whatever value it had before the
            ' click.
            KUT_V = ((kut_3D * (-1)) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795

        End If


        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

    End Sub

    ''' <summary>
    ''' Selects the Racva_451 block. It sets the radian angles, shows the radio options for this
    ''' block, marks Button35 as the only highlighted fitting button, loads previews for whichever
    ''' view mode is active and fills the profile list with the "RACVA" key.
    ''' </summary>
    Private Sub Button35_Click(sender As Object, e As EventArgs) Handles Button35.Click '451 VERZIJA objekta

        ' Both branches give the same value for 0 (0 / 57.2957795 = 0); a spinner of 45 yields
        ' about 0.7854 radians for both KUT_H and KUT_V.
        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = (mypalleteWD.NumericUpDown4.Value / 57.2957795)
            KUT_V = (mypalleteWD.NumericUpDown4.Value / 57.2957795)
        End If
        mypalleteWD.Button46.Text = "Ubaci objekt"
        ' RadioButton10 to RadioButton13 are offered for this block and RadioButton14 is hidden;
        ' visibility is set before provjera_rb_a runs.
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = True
        RadioButton14.Visible = False
        provjera_rb_a()

        ' BackColor only shows while UseVisualStyleBackColor is False, so this pair highlights
        ' Button35. Setting the flag back to True on the other buttons hides their colour and
        ' clears the selected state that the CheckBox handlers read.
        mypalleteWD.Button35.BackColor = Color.LightSkyBlue
        mypalleteWD.Button35.UseVisualStyleBackColor = False

        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button36.UseVisualStyleBackColor = True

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

        ' The name is stored before the rotation reset and image loading, which all build their
        ' file paths from it.
        IME_OBJEKTA_3D = "Racva_451"
        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0


        Dim bmp As Image = Nothing
        bmp = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bmp)
        Else
            mypalleteWD.ImageList1.Images(0) = bmp
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
        ' First-mode rotation uses kut_3D minus the spinner; when CheckBox2 is on, the thumbnail
        ' is rotated again to 270 below.
        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)


        ' In the first view mode the right preview is the PNG of the same block.
        If mypalleteWD.CheckBox1.Checked = True Then
            Dim bmp1 As Image = Nothing
            bmp1 = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bmp1)
            Else
                mypalleteWD.ImageList2.Images(0) = bmp1
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)


            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bmp1.Dispose()
        End If

        ' Called between the two mode blocks with this block's category key.
        ISPUNI_LISTVIEW_SA_PROFILIMA("RACVA")


        ' In the second view mode the thumbnail is rotated to a fixed 270 degrees and the right
        ' preview shows V1_Racva_45, the same pair CheckBox2_Click picks for Button35.
        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)
            mypalleteWD.PictureBox2.Visible = True
            IME_OBJEKTA_3D_2 = "V1_Racva_45"
            ROTACIJA_OBJEKTA_3D = 0
            kut_3D = 0


            Dim bmp1 As Image = Nothing
            bmp1 = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bmp1)
            Else
                mypalleteWD.ImageList2.Images(0) = bmp1
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)


            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bmp1.Dispose()


        End If

        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
    End Sub

    ''' <summary>
    ''' Same sequence as Button35_Click but for the Redukcija block: only three radio options and
    ''' the "REDUKCIJA" key for the profile list.
    ''' </summary>
    Private Sub Button41_Click(sender As Object, e As EventArgs) Handles Button41.Click 'REDUKCIJA  objekta

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = (mypalleteWD.NumericUpDown4.Value / 57.2957795)
            KUT_V = (mypalleteWD.NumericUpDown4.Value / 57.2957795)
        End If
        mypalleteWD.Button46.Text = "Ubaci objekt"
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        ' Only RadioButton10 to RadioButton12 apply to this block.
        RadioButton13.Visible = False
        RadioButton14.Visible = False
        provjera_rb_a()

        ' Makes Button41 the only highlighted fitting button; all twelve others get
        ' UseVisualStyleBackColor = True.
        mypalleteWD.Button41.BackColor = Color.LightSkyBlue
        mypalleteWD.Button41.UseVisualStyleBackColor = False
        mypalleteWD.Button34.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True

        mypalleteWD.Button39.UseVisualStyleBackColor = True
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button40.UseVisualStyleBackColor = True


        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True

        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True
        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True

        IME_OBJEKTA_3D = "Redukcija"
        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0


        Dim bmp As Image = Nothing
        ' The thumbnail path is built from the name just stored, so this step must follow the
        ' assignment above.
        bmp = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bmp)
        Else
            mypalleteWD.ImageList1.Images(0) = bmp
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)


        ' The first view mode pairs the thumbnail with the same-name PNG, as in CheckBox1_Click.
        If mypalleteWD.CheckBox1.Checked = True Then
            Dim bmp1 As Image = Nothing
            bmp1 = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bmp1)
            Else
                mypalleteWD.ImageList2.Images(0) = bmp1
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)

            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bmp1.Dispose()
        End If


        ISPUNI_LISTVIEW_SA_PROFILIMA("REDUKCIJA")

        ' The second view mode uses V1_Redukcija with the 270-degree thumbnail, matching
        ' CheckBox2_Click for Button41.
        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)
            mypalleteWD.PictureBox2.Visible = True
            IME_OBJEKTA_3D_2 = "V1_Redukcija"
            ROTACIJA_OBJEKTA_3D = 0
            kut_3D = 0

            Dim bmp1 As Image = Nothing
            bmp1 = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")

            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bmp1)
            Else
                mypalleteWD.ImageList2.Images(0) = bmp1
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)

            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bmp1.Dispose()


        End If

        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
    End Sub

    ''' <summary>
    ''' Same sequence for the Luk_901 block, with three radio options and the "LUK" key for the
    ''' profile list.
    ''' </summary>
    Private Sub Button39_Click(sender As Object, e As EventArgs) Handles Button39.Click 'LUK 901 Objekt

        If mypalleteWD.NumericUpDown4.Value = 0 Then
            KUT_H = 0
            KUT_V = 0
        Else
            KUT_H = (mypalleteWD.NumericUpDown4.Value / 57.2957795)
            KUT_V = (mypalleteWD.NumericUpDown4.Value / 57.2957795)
        End If
        mypalleteWD.Button46.Text = "Ubaci objekt"
        RadioButton10.Visible = True
        RadioButton11.Visible = True
        RadioButton12.Visible = True
        RadioButton13.Visible = False
        RadioButton14.Visible = False
        provjera_rb_a()

        ' Makes Button39 the only highlighted fitting button, which CheckBox1_Click maps back to
        ' Luk_901.
        mypalleteWD.Button39.BackColor = Color.LightSkyBlue
        mypalleteWD.Button39.UseVisualStyleBackColor = False
        mypalleteWD.Button36.UseVisualStyleBackColor = True
        mypalleteWD.Button35.UseVisualStyleBackColor = True
        mypalleteWD.Button34.UseVisualStyleBackColor = True

        mypalleteWD.Button41.UseVisualStyleBackColor = True

        mypalleteWD.Button40.UseVisualStyleBackColor = True


        mypalleteWD.Button44.UseVisualStyleBackColor = True
        mypalleteWD.Button45.UseVisualStyleBackColor = True

        mypalleteWD.Button42.UseVisualStyleBackColor = True
        mypalleteWD.Button43.UseVisualStyleBackColor = True

        mypalleteWD.Button48.UseVisualStyleBackColor = True
        mypalleteWD.Button49.UseVisualStyleBackColor = True
        mypalleteWD.Button50.UseVisualStyleBackColor = True


        IME_OBJEKTA_3D = "Luk_901"
        ROTACIJA_OBJEKTA_3D = 0
        kut_3D = 0

        Dim bmp As Image = Nothing
        bmp = ThumbnailReader.GetBitmap(Putanja_Glavnog_Foldera & "3D_Blokovi\Picturebox1\" & IME_OBJEKTA_3D & ".dwg")

        mypalleteWD.ImageList1.Images.Clear()
        mypalleteWD.ImageList1.ImageSize = New Size(100, 100)
        If mypalleteWD.ImageList1.Images.Count = 0 Then
            mypalleteWD.ImageList1.Images.Add(bmp)
        Else
            mypalleteWD.ImageList1.Images(0) = bmp
        End If

        mypalleteWD.PictureBox1.Image = mypalleteWD.ImageList1.Images(0)
        ' With the spinner at 30 the helper receives -30, since kut_3D was just reset to 0.
        rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)


        If mypalleteWD.CheckBox1.Checked = True Then
            Dim bmp1 As Image = Nothing
            bmp1 = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bmp1)
            Else
                mypalleteWD.ImageList2.Images(0) = bmp1
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)


            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bmp1.Dispose()
        End If


        ' The profile list is filled after the first-mode preview and before the second-mode one.
        ISPUNI_LISTVIEW_SA_PROFILIMA("LUK")

        ' Second view mode: the thumbnail is turned to 270 and V1_Luk_901 goes to the right
        ' preview, as CheckBox2_Click does for Button39.
        If mypalleteWD.CheckBox2.Checked = True Then

            rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images(0), 270)
            mypalleteWD.PictureBox2.Visible = True
            IME_OBJEKTA_3D_2 = "V1_Luk_901"
            ROTACIJA_OBJEKTA_3D = 0
            kut_3D = 0

            Dim bmp1 As Image = Nothing
            bmp1 = Image.FromFile(Putanja_Glavnog_Foldera & "3D_Blokovi/Slike/" & IME_OBJEKTA_3D_2 & ".png")
            mypalleteWD.ImageList2.Images.Clear()
            mypalleteWD.ImageList2.ImageSize = New Size(100, 100)
            If mypalleteWD.ImageList2.Images.Count = 0 Then
                mypalleteWD.ImageList2.Images.Add(bmp1)
            Else
                mypalleteWD.ImageList2.Images(0) = bmp1
            End If
            mypalleteWD.PictureBox2.Image = mypalleteWD.ImageList2.Images(0)
            rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images(0), kut_3D - mypalleteWD.NumericUpDown4.Value)
            bmp1.Dispose()

        End If

        ' Returns focus to the drawing so the user can continue there after picking the fitting.
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
    End Sub

    ''' <summary>
    ''' No body; entering GroupBox4 does nothing.
    ''' </summary>
    Private Sub GroupBox4_Enter(sender As Object, e As EventArgs) Handles GroupBox4.Enter

    End Sub
End Class
