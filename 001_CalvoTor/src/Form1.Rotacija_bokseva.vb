' Lets the user pick one line in the active AutoCAD drawing, works out how far that line is turned
' past the 45° direction below it, and previews the chosen fitting in eight direction boxes turned
' by that amount. stari_select hides the form during the pick and stores the angle in shared form
' fields. It then chooses the fitting's picture from ImageList2 by strObjekat and hands it to
' rotacija_bokseva, or to rotacija_bokseva1 for fittings shown unturned. The Shown handler sets
' Button24's picture and centers the form on the monitor named in the user's registry.
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Acaddb = Autodesk.AutoCAD.DatabaseServices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides the form while the user picks in the drawing. It shows the form again on each normal
    ''' way out: after a cancelled prompt, after Cancel on the count warning, and after the preview
    ''' is drawn.
    ''' </summary>
    Public Sub stari_select()
        Me.Hide()
' OK on the warning jumps back to here. That jump leaves the Using block, so its transaction is
' disposed and a new one is started for the next prompt.
Line:
        Dim acSSPrompt As PromptSelectionResult
        Dim acDocGS As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim acDBGS As Database = acDocGS.Database
        Dim aTypeGS(0) As TypedValue

        ' The DXF start filter admits only LINE entities, but it does not limit how many are
        ' picked, so the count check below does that.
        aTypeGS.SetValue(New TypedValue(DxfCode.Start, "Line"), 0)
        Dim acSelFtrGS As New SelectionFilter(aTypeGS)
        ' The transaction is only used to open the picked line for reading and is never committed;
        ' leaving the Using block ends it.
        Using acTransGS As Transaction = acDBGS.TransactionManager.StartTransaction()
            acSSPrompt = acDocGS.Editor.GetSelection(acSelFtrGS)
            If acSSPrompt.Status <> PromptStatus.OK Then
            Else
                Dim SelSet As SelectionSet = acSSPrompt.Value
                ' Zero lines or several lines bring up the warning: OK retries the pick, and
                ' Cancel restores the form without touching the preview.
                If SelSet.Count <> 1 Then
                    Dim result As MsgBoxResult
                    result = MsgBox("Oznacite samo jednu liniju!", MsgBoxStyle.OkCancel, "MELREMEX poruka:")
                    If result = MsgBoxResult.Ok Then
                        GoTo Line


                    Else
                        Me.Show()
                        Exit Sub
                    End If

                End If
                Dim idSetGS As New ObjectIdCollection()
                idSetGS = New ObjectIdCollection(SelSet.GetObjectIds())

                For Each idEntGS As ObjectId In idSetGS
                    Dim acEntGS As Entity = acTransGS.GetObject(idEntGS, OpenMode.ForRead)
                    If TypeOf acEntGS Is Acaddb.Line Then

                        Dim aklin As Acaddb.Line = acEntGS
                        Dim pt00 As New Point2d(aklin.StartPoint.X, aklin.StartPoint.Y)
                        Dim pt01 As New Point2d(aklin.EndPoint.X, aklin.EndPoint.Y)
                        ' Angle of the start-to-end vector in the XY plane, from 0 to 2π
                        ' anticlockwise from the X axis; Z is dropped.
                        Dim kut As Double = pt00.GetVectorTo(pt01).Angle
                        ' Keeps only the offset above the 45° direction just below the angle, so a
                        ' line and its reverse give the same value. A value lying exactly on a
                        ' band edge matches no test and stays 0. Example: (0,0) to (10,5) gives
                        ' 0.4636 rad in the first band, and (10,5) to (0,0) gives 3.6052 −
                        ' 3.14159265 = 0.4636.
                        kut_zaokreta = 0
                        If kut > 0 And kut < 0.78539816 Then kut_zaokreta = kut
                        If kut > 0.78539816 And kut < Math.PI / 2 Then kut_zaokreta = kut - 0.78539816
                        If kut > 1.57079633 And kut < 2.35619449 Then kut_zaokreta = kut - 1.57079633
                        If kut > 2.35619449 And kut < 3.14159265 Then kut_zaokreta = kut - 2.35619449
                        If kut > 3.14159265 And kut < 5 * Math.PI / 4 Then kut_zaokreta = kut - 3.14159265
                        If kut > 3.92699082 And kut < 4.71238898 Then kut_zaokreta = kut - 3.92699082
                        If kut > 4.71238898 And kut < 5.49778714 Then kut_zaokreta = kut - 4.71238898
                        If kut > 5.49778714 Then kut_zaokreta = kut - 5.49778714
                        ' Converts to whole degrees; the example above gives 0.4636 × 57.2957795 ≈
                        ' 26.56, rounded to 27. rotacija_bokseva adds this value to every box's
                        ' turn.
                        kut_stupnjevi = Math.Round(kut_zaokreta * 57.2957795, 0)

                        GroupBox2.Text = "Kut zaokreta: " & kut_stupnjevi
                        ' strObjekat picks the fitting's picture by its fixed position in
                        ' ImageList2, and the indices do not follow the order of the tests. A
                        ' value that matches none leaves the boxes as they were, though the group
                        ' box caption above is still updated.
                        If strObjekat = "elbow45" Then rotacija_bokseva(ImageList2.Images(0))
                        If strObjekat = "relbow45" Then rotacija_bokseva(ImageList2.Images(1))
                        If strObjekat = "elbow90" Then rotacija_bokseva(ImageList2.Images(2))
                        If strObjekat = "relbow90" Then rotacija_bokseva(ImageList2.Images(3))

                        If strObjekat = "branche45" Then rotacija_bokseva(ImageList2.Images(4))
                        If strObjekat = "rbranche45" Then rotacija_bokseva(ImageList2.Images(5))
                        If strObjekat = "branche90" Then rotacija_bokseva(ImageList2.Images(6))
                        If strObjekat = "rbranche90" Then rotacija_bokseva(ImageList2.Images(7))

                        If strObjekat = "rc1" Then rotacija_bokseva(ImageList2.Images(8))
                        If strObjekat = "rc2" Then rotacija_bokseva(ImageList2.Images(9))

                        If strObjekat = "sifon" Then rotacija_bokseva(ImageList2.Images(10))
                        If strObjekat = "sifon1" Then rotacija_bokseva(ImageList2.Images(11))
                        If strObjekat = "sifon2" Then rotacija_bokseva(ImageList2.Images(12))
                        If strObjekat = "sifon3" Then rotacija_bokseva(ImageList2.Images(13))
                        If strObjekat = "sifon4" Then rotacija_bokseva(ImageList2.Images(14))

                        If strObjekat = "reduction" Then rotacija_bokseva(ImageList2.Images(15))
                        If strObjekat = "dbranche45" Then rotacija_bokseva(ImageList2.Images(20))
                        If strObjekat = "dbranche90" Then rotacija_bokseva(ImageList2.Images(21))

                        If strObjekat = "dxelbow45" Then rotacija_bokseva(ImageList2.Images(16))
                        If strObjekat = "dxelbow451" Then rotacija_bokseva(ImageList2.Images(17))
                        If strObjekat = "brancheelbow" Then rotacija_bokseva(ImageList2.Images(18))
                        If strObjekat = "brancheelbow_1" Then rotacija_bokseva(ImageList2.Images(19))

                        If strObjekat = "rotb" Then rotacija_bokseva(ImageList2.Images(22))
                        ' vc and kapa go to rotacija_bokseva1, which ignores the angle.
                        If strObjekat = "vc" Then rotacija_bokseva1(ImageList2.Images(24))
                        If strObjekat = "rt" Then rotacija_bokseva(ImageList2.Images(25))
                        If strObjekat = "rg" Then rotacija_bokseva(ImageList2.Images(26))
                        If strObjekat = "revizija" Then rotacija_bokseva(ImageList2.Images(23))
                        If strObjekat = "kapa" Then rotacija_bokseva1(ImageList2.Images(27))

                    End If

                Next
            End If
        End Using
        Me.Show()
    End Sub

    Private Sub Button31_MouseMove(sender As Object, e As MouseEventArgs)

    End Sub

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim img As Image = My.Resources.zatvori
        Button24.Image = ResizeImageForButton(img, Button24, 30)
        Button24.ImageAlign = ContentAlignment.MiddleCenter
        Button24.TextImageRelation = TextImageRelation.ImageBeforeText
        Dim displ As Screen
        Dim broj As String = "0"
        ' The registry value holds a screen device name; it is read only when present, otherwise
        ' broj keeps "0".
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            broj = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)
        End If
        ' The form is centered in the working area of the first screen whose DeviceName equals the
        ' stored name; if none matches, Location is left as it was.
        For Each displ In Screen.AllScreens
            If displ.DeviceName.ToString = broj Then
                Me.StartPosition = FormStartPosition.Manual
                ' Offsets are taken inside the working area, and adding its Location keeps them
                ' right on a monitor whose origin is not 0,0. Example: a 1080-high area and a
                ' 400-high form give 540 − 200 = 340.
                Dim ht As Integer = displ.WorkingArea.Height / 2 - Me.Height / 2
                Dim wd As Integer = displ.WorkingArea.Width / 2 - Me.Width / 2
                Me.Location = displ.WorkingArea.Location + New Point(wd, ht)
                Exit For
            End If
        Next displ
        ' Turned off after positioning, which removes the title bar's system buttons.
        Me.ControlBox = False
    End Sub

    ''' <summary>
    ''' Shows the fitting in each direction box, PictureBox1 to PictureBox8 at 0° to 315° in steps of
    ''' 45°, turned further by kut_stupnjevi. The angles count anticlockwise as in the drawing.
    ''' </summary>
    Public Sub rotacija_bokseva(ByVal slika As Image)
        Dim boksevi() As PictureBox = {PictureBox1, PictureBox2, PictureBox3, PictureBox4, PictureBox5, PictureBox6, PictureBox7, PictureBox8}
        For i As Integer = 0 To 7
            ' Box i gets i × 45 + kut_stupnjevi degrees, passed negated to RotateImageByA; with
            ' kut_stupnjevi at 27, PictureBox3 (i = 2) gets −117.
            boksevi(i).Image = frm_P.RotateImageByA(slika, -(i * 45 + kut_stupnjevi))
        Next
    End Sub

    ''' <summary>
    ''' For vc and kapa, which look the same from every side: each box shows the picture unturned.
    ''' </summary>
    Public Sub rotacija_bokseva1(ByVal slika As Image)
        For Each boks As PictureBox In {PictureBox1, PictureBox2, PictureBox3, PictureBox4, PictureBox5, PictureBox6, PictureBox7, PictureBox8}
            ' Every box is given the same Image object; no copies are made.
            boks.Image = slika
        Next
    End Sub

End Class
