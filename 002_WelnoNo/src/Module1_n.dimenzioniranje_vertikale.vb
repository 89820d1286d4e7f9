' Pipe-sizing helpers and a drawing command for an AutoCAD plug-in that reads its inputs from the
' controls of the mypalleteWD palette. The sizing functions map a flow value or a minimum profile
' onto a fixed ladder of nominal sizes, and the flow-based ones never go below the palette's
' NumericUpDown1 value. The picture and radio-button routines adjust that same palette's controls.
' crtaj_spojnicu asks for two points and builds a temporary line and circle in model space. It
' sweeps the circle along the line into a solid inside a nested transaction, tags the solid with
' length data, then erases the temporary entities before committing.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.IO.Path
Imports System.Drawing
Imports UtilsApp
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Module Module1_n


    ''' <summary>
    ''' Rounds a minimum profile up to the next size in the ladder 32, 50, 80, 100, 125, 150, 200,
    ''' 250, 300, 400, 500, and caps anything over 500 at 500; zero or negative input gives 32. The
    ''' argument is compared late-bound, so any value convertible to a number works, and each string
    ''' literal is converted to the Double result. Example: 60 gives 80, 500 gives 500, and 501 also
    ''' gives 500.
    ''' </summary>
    Function odaberi_profil_prvi_put_SML(minimalni_profil As Object) As Double

        If minimalni_profil <= 32 Then
            odaberi_profil_prvi_put_SML = "32"
        ElseIf minimalni_profil <= 50 Then
            odaberi_profil_prvi_put_SML = "50"
        ElseIf minimalni_profil <= 80 Then
            odaberi_profil_prvi_put_SML = "80"
        ElseIf minimalni_profil <= 100 Then
            odaberi_profil_prvi_put_SML = "100"
        ElseIf minimalni_profil <= 125 Then
            odaberi_profil_prvi_put_SML = "125"
        ElseIf minimalni_profil <= 150 Then
            odaberi_profil_prvi_put_SML = "150"
        ElseIf minimalni_profil <= 200 Then
            odaberi_profil_prvi_put_SML = "200"
        ElseIf minimalni_profil <= 250 Then
            odaberi_profil_prvi_put_SML = "250"
        ElseIf minimalni_profil <= 300 Then
            odaberi_profil_prvi_put_SML = "300"
        ElseIf minimalni_profil <= 400 Then
            odaberi_profil_prvi_put_SML = "400"
        ElseIf minimalni_profil <= 500 Then
            odaberi_profil_prvi_put_SML = "500"
        Else
            odaberi_profil_prvi_put_SML = "500"
        End If

    End Function

    ''' <summary>
    ''' Uses the same rounding as the previous function over a different ladder: 32, 56, 70, 100,
    ''' then 125 through 500 as before. Example: 60 gives 70 here, where the previous function gives
    ''' 80; values above 500 are capped at 500.
    ''' </summary>
    Function odaberi_profil_prvi_put_As(minimalni_profil As Object) As Double

        If minimalni_profil <= 32 Then
            odaberi_profil_prvi_put_As = "32"
        ElseIf minimalni_profil <= 56 Then
            odaberi_profil_prvi_put_As = "56"
        ElseIf minimalni_profil <= 70 Then
            odaberi_profil_prvi_put_As = "70"
        ElseIf minimalni_profil <= 100 Then
            odaberi_profil_prvi_put_As = "100"
        ElseIf minimalni_profil <= 125 Then
            odaberi_profil_prvi_put_As = "125"
        ElseIf minimalni_profil <= 150 Then
            odaberi_profil_prvi_put_As = "150"
        ElseIf minimalni_profil <= 200 Then
            odaberi_profil_prvi_put_As = "200"
        ElseIf minimalni_profil <= 250 Then
            odaberi_profil_prvi_put_As = "250"
        ElseIf minimalni_profil <= 300 Then
            odaberi_profil_prvi_put_As = "300"
        ElseIf minimalni_profil <= 400 Then
            odaberi_profil_prvi_put_As = "400"
        ElseIf minimalni_profil <= 500 Then
            odaberi_profil_prvi_put_As = "500"
        Else
            odaberi_profil_prvi_put_As = "500"
        End If

    End Function

    ''' <summary>
    ''' Offsets a point by a distance along a direction in the XY plane and keeps Z; the angle is in
    ''' radians because it goes straight to Math.Cos and Math.Sin. Example: from (10,0,5) at angle
    ''' pi/2 and distance 3, the result is about (10,3,5). The Point3d is returned boxed as Object.
    ''' </summary>
    Function PolarPoint(pPt As Point3d, dAng As Double, dDist As Double) As Object

        Return New Point3d(pPt.X + dDist * Math.Cos(dAng), pPt.Y + dDist * Math.Sin(dAng), pPt.Z)

    End Function

    ''' <summary>
    ''' Picks a PVC size from a flow value. Each flow band has a minimum size (up to 1.7 gives 50,
    ''' up to 5.0 gives 75, up to 13.8 gives 110, and so on up to 300), and the palette's
    ''' NumericUpDown1 value is returned instead whenever it reaches that minimum, so the result is
    ''' the larger of the two. Above 200.6 the result is 300 whatever the control holds. Example:
    ''' flow 10 with the control at 50 gives 110; with the control at 125 it gives 125.
    ''' </summary>
    Function automatsko_dimenzioniranje_vertikale_PVC(protok As Object, f As Object) As Object

        f = 0.33

        If protok <= 1.7 Then
            If mypalleteWD.NumericUpDown1.Value >= 50 Then
                automatsko_dimenzioniranje_vertikale_PVC = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_PVC = 50
            End If
        ElseIf protok <= 5.0 Then
            If mypalleteWD.NumericUpDown1.Value >= 75 Then
                automatsko_dimenzioniranje_vertikale_PVC = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_PVC = 75
            End If
        ElseIf protok <= 13.8 Then
            If mypalleteWD.NumericUpDown1.Value >= 110 Then
                automatsko_dimenzioniranje_vertikale_PVC = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_PVC = 110
            End If
        ElseIf protok <= 17.45 Then
            If mypalleteWD.NumericUpDown1.Value >= 125 Then
                automatsko_dimenzioniranje_vertikale_PVC = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_PVC = 125
            End If
        ElseIf protok <= 37.5 Then
            If mypalleteWD.NumericUpDown1.Value >= 160 Then
                automatsko_dimenzioniranje_vertikale_PVC = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_PVC = 160
            End If
        ElseIf protok <= 68.0 Then
            If mypalleteWD.NumericUpDown1.Value >= 200 Then
                automatsko_dimenzioniranje_vertikale_PVC = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_PVC = 200
            End If
        ElseIf protok <= 120.0 Then
            If mypalleteWD.NumericUpDown1.Value >= 250 Then
                automatsko_dimenzioniranje_vertikale_PVC = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_PVC = 250
            End If
        ElseIf protok <= 200.6 Then
            If mypalleteWD.NumericUpDown1.Value >= 300 Then
                automatsko_dimenzioniranje_vertikale_PVC = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_PVC = 300
            End If
        Else
            automatsko_dimenzioniranje_vertikale_PVC = 300
        End If

    End Function

    ''' <summary>
    ''' Follows the same rule as the PVC variant with the SML band limits: up to 1.7 gives 50, up to
    ''' 5.9 gives 80, up to 10.7 gives 100, up to 17.45 gives 125, up to 31.6 gives 150, then 200,
    ''' 250 and 300 as before. Example: flow 6 with the control at 50 falls in the 10.7 band and
    ''' gives 100.
    ''' </summary>
    Function automatsko_dimenzioniranje_vertikale_SML(protok As Object, f As Object) As Object

        f = 0.33

        If protok <= 1.7 Then
            If mypalleteWD.NumericUpDown1.Value >= 50 Then
                automatsko_dimenzioniranje_vertikale_SML = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_SML = 50
            End If
        ElseIf protok <= 5.9 Then
            If mypalleteWD.NumericUpDown1.Value >= 80 Then
                automatsko_dimenzioniranje_vertikale_SML = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_SML = 80
            End If
        ElseIf protok <= 10.7 Then
            If mypalleteWD.NumericUpDown1.Value >= 100 Then
                automatsko_dimenzioniranje_vertikale_SML = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_SML = 100
            End If
        ElseIf protok <= 17.45 Then
            If mypalleteWD.NumericUpDown1.Value >= 125 Then
                automatsko_dimenzioniranje_vertikale_SML = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_SML = 125
            End If
        ElseIf protok <= 31.6 Then
            If mypalleteWD.NumericUpDown1.Value >= 150 Then
                automatsko_dimenzioniranje_vertikale_SML = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_SML = 150
            End If
        ElseIf protok <= 68.0 Then
            If mypalleteWD.NumericUpDown1.Value >= 200 Then
                automatsko_dimenzioniranje_vertikale_SML = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_SML = 200
            End If
        ElseIf protok <= 120.0 Then
            If mypalleteWD.NumericUpDown1.Value >= 250 Then
                automatsko_dimenzioniranje_vertikale_SML = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_SML = 250
            End If
        ElseIf protok <= 200.6 Then
            If mypalleteWD.NumericUpDown1.Value >= 300 Then
                automatsko_dimenzioniranje_vertikale_SML = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_SML = 300
            End If
        Else
            automatsko_dimenzioniranje_vertikale_SML = 300
        End If

    End Function

    ''' <summary>
    ''' Shares the SML band limits but uses 56 and 70 for the two lowest bands; the control value is
    ''' again returned once it reaches the band minimum. Example: flow 1 with the control at 50
    ''' gives 56, where the SML function would give 50.
    ''' </summary>
    Function automatsko_dimenzioniranje_vertikale_As(protok As Object, f As Object) As Object

        f = 0.33

        If protok <= 1.7 Then
            If mypalleteWD.NumericUpDown1.Value >= 56 Then
                automatsko_dimenzioniranje_vertikale_As = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_As = 56
            End If
        ElseIf protok <= 5.9 Then
            If mypalleteWD.NumericUpDown1.Value >= 70 Then
                automatsko_dimenzioniranje_vertikale_As = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_As = 70
            End If
        ElseIf protok <= 10.7 Then
            If mypalleteWD.NumericUpDown1.Value >= 100 Then
                automatsko_dimenzioniranje_vertikale_As = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_As = 100
            End If
        ElseIf protok <= 17.45 Then
            If mypalleteWD.NumericUpDown1.Value >= 125 Then
                automatsko_dimenzioniranje_vertikale_As = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_As = 125
            End If
        ElseIf protok <= 31.6 Then
            If mypalleteWD.NumericUpDown1.Value >= 150 Then
                automatsko_dimenzioniranje_vertikale_As = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_As = 150
            End If
        ElseIf protok <= 68.0 Then
            If mypalleteWD.NumericUpDown1.Value >= 200 Then
                automatsko_dimenzioniranje_vertikale_As = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_As = 200
            End If
        ElseIf protok <= 120.0 Then
            If mypalleteWD.NumericUpDown1.Value >= 250 Then
                automatsko_dimenzioniranje_vertikale_As = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_As = 250
            End If
        ElseIf protok <= 200.6 Then
            If mypalleteWD.NumericUpDown1.Value >= 300 Then
                automatsko_dimenzioniranje_vertikale_As = mypalleteWD.NumericUpDown1.Value
            Else
                automatsko_dimenzioniranje_vertikale_As = 300
            End If
        Else
            automatsko_dimenzioniranje_vertikale_As = 300
        End If

    End Function


    ''' <summary>
    ''' Shows a rotated copy of the image in the first picture box. KUT is in degrees because it
    ''' ends up in Graphics.RotateTransform, and the Image argument is passed on to a Bitmap
    ''' parameter, so it must be a Bitmap at run time.
    ''' </summary>
    Sub rotacija_PICTUREBOX1(bmp As Image, KUT As Integer)

        mypalleteWD.PictureBox1.Image = RotateImageByAngle(bmp, KUT)

    End Sub
    ''' <summary>
    ''' Does the same as the previous routine, for the second picture box.
    ''' </summary>
    Sub rotacija_PICTUREBOX2(bmp As Image, KUT As Integer)

        mypalleteWD.PictureBox2.Image = RotateImageByAngle(bmp, KUT)

    End Sub


    ''' <summary>
    ''' Moves the selection to RadioButton11 when RadioButton10, 12, 13 or 14 is checked while
    ''' hidden, so the checked option is always one the user can see. The four checks are
    ''' independent and run in order, each with the same target.
    ''' </summary>
    Sub provjera_rb_a()

        If mypalleteWD.RadioButton10.Checked = True And mypalleteWD.RadioButton10.Visible = False Then

            mypalleteWD.RadioButton11.Checked = True

        End If

        If mypalleteWD.RadioButton12.Checked = True And mypalleteWD.RadioButton12.Visible = False Then

            mypalleteWD.RadioButton11.Checked = True

        End If

        If mypalleteWD.RadioButton13.Checked = True And mypalleteWD.RadioButton13.Visible = False Then

            mypalleteWD.RadioButton11.Checked = True

        End If

        If mypalleteWD.RadioButton14.Checked = True And mypalleteWD.RadioButton14.Visible = False Then

            mypalleteWD.RadioButton11.Checked = True

        End If

    End Sub


    ''' <summary>
    ''' Draws the bitmap rotated by angle degrees about its own centre onto a new 100 by 100 pixel
    ''' canvas, so only the part of the rotated picture that falls inside that square is kept,
    ''' whatever the source size. The translate, rotate, translate-back sequence makes the turn
    ''' happen around the centre instead of the top-left corner.
    ''' </summary>
    Function RotateImageByAngle(bmp As Bitmap, angle As Single) As Bitmap

        ' Prepare an image of the required size.
        Dim rotated As New Bitmap(100, 100)

        ' Turn the rotated image into a Graphics object.
        Dim g As Graphics = Graphics.FromImage(rotated)

        ' Translate to a point above the image's
        ' center point.
        g.TranslateTransform(bmp.Width / 2, bmp.Height / 2)

        ' Rotate the Graphics object by angle.
        g.RotateTransform(angle)

        ' Translate back again.
        g.TranslateTransform(-bmp.Width / 2, -bmp.Height / 2)

        ' Draw the image at (0, 0) on the Graphics object
        ' translated and rotated above.
        g.DrawImage(bmp, New Point(0, 0))
        ' Disposing the Graphics releases its drawing resources; the rotated bitmap stays valid
        ' and passes to the caller.
        g.Dispose()

        Return rotated
    End Function

    ''' <summary>
    ''' The prefix argument is a number in text form that sets the circle size. A non-numeric string
    ''' makes the conversion below throw before any point is asked for.
    ''' </summary>
    Public Sub crtaj_spojnicu(ByVal prefix As String)

        'funkcija CRTAJ SPOJNICU 

        provjeri_materijal() 'OBAVEZNO
        lejer()

        Dim value As Double
        ' Implicit string to Double conversion: "110" becomes 110, which later gives a circle
        ' radius of 5.5.
        value = prefix

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database
        Dim acBlkTbl As BlockTable


        Dim p1 As Point3d
        Dim p2 As Point3d
        Dim p3 As Point3d
        Dim p4 As Point3d

        ' The same options object is reused for the second prompt, with a base point set so the
        ' rubber-band line is drawn from the first point.
        Dim ptOpt As PromptPointOptions = New PromptPointOptions("")
        ptOpt.Message = vbLf & "Oznaci prvu tocku: "

        Dim res As PromptPointResult
        res = doc.Editor.GetPoint(ptOpt)
        ' The value is read before the status is checked, and only a cancel status stops the
        ' command; p2 is a copy of the first point and serves as circle centre and line start.
        p1 = res.Value
        p2 = New Point3d(p1.X, p1.Y, p1.Z)

        'tocka 2 za linijski segment
        If res.Status <> PromptStatus.Cancel Then
            ptOpt.Message = vbLf + "Oznaci drugu tocku: "
            ptOpt.UseBasePoint = True
            ptOpt.BasePoint = p2
            Dim res2 As PromptPointResult
            res2 = doc.Editor.GetPoint(ptOpt)
            p3 = res2.Value
            ' p4 copies the second point and is the end of the line that becomes the sweep path.
            p4 = New Point3d(p3.X, p3.Y, p3.Z)
            If res2.Status <> PromptStatus.Cancel Then

                'p2 je tocka iz koje vuce CIRCLE
                'p3 je tocka do koje se vuce linijski segment
                'p1 i p4 su tocke pocetka i kraja linijskog segmenta koji ce postati putanja NAGIBA


                Using trans As Transaction = db.TransactionManager.StartTransaction()

                    ' The helper line and circle created in this transaction are only written when
                    ' trans commits at the end; leaving the Using without that commit, as the
                    ' early Return below does, discards them.
                    acBlkTbl = trans.GetObject(db.BlockTableId, OpenMode.ForRead)

                    Dim acBlkTblRec As BlockTableRecord
                    acBlkTblRec = trans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    '1. crtam LINIJSKI SEGMENT

                    Dim line1 As New Line(p2, p4)
                    line1.SetDatabaseDefaults(db)
                    line1.Visible = True
                    acBlkTblRec.AppendEntity(line1)
                    trans.AddNewlyCreatedDBObject(line1, True)

                    '2.1. crtam CIRCLE
                    Dim Krug As New Circle
                    Krug.SetDatabaseDefaults(db)
                    Krug.Center = p2
                    ' The radius is half of value times 0.1, so the diameter is one tenth of the
                    ' number passed in: prefix 110 gives diameter 11 and radius 5.5.
                    Krug.Radius = value * 0.1 * 0.5

                    Krug.Visible = True
                    acBlkTblRec.AppendEntity(Krug)

                    trans.AddNewlyCreatedDBObject(Krug, True)

                    'crtam SWEEP
                    'OSA CIJELE NAREDBE JE u SWEEP a NE U cIRCLE
                    'swEEP MORATE PROGRAMATSKI SMJESTITI  U UCS!!
                    Dim doc1 As Document = Core.Application.DocumentManager.MdiActiveDocument
                    ' This is the same active document, so the transaction started next is nested
                    ' inside trans and sees the uncommitted line and circle; its commit becomes
                    ' permanent only when trans commits too.
                    Dim db1 As Database = doc1.Database
                    Dim ed1 As Editor = doc1.Editor


                    ' Jump into a transaction
                    Using tr As Transaction =
    db1.TransactionManager.StartTransaction()

                        ' Any exception in this block ends the inner transaction without a commit,
                        ' so no solid is kept and the error is written to the command line. The code after this Using
                        ' still erases the line and circle and commits the outer transaction.
                        Try

                            ' Get the entities to sweep as 3D solid (e1) and 
                            ' the entity to be used as the sweep path (i.e. the spline) (e2)

                            Dim e1 As Entity =
                            TryCast(tr.GetObject(Krug.ObjectId,
                                           OpenMode.ForRead),
                                  Entity)

                            ' The line is opened as a Curve because the sweep needs it as a path
                            ' and needs its start point; the circle only has to be an Entity
                            ' profile.
                            Dim e2 As Curve =
                            TryCast(tr.GetObject(line1.ObjectId,
                                           OpenMode.ForRead),
                                  Curve)

                            ' Make sure the entities selected were valid
                            If e1 Is Nothing OrElse e2 Is Nothing Then
                                ed1.WriteMessage(vbLf & "Problem opening the selected entities.")
                                ' Return leaves both Using blocks, so the outer transaction is
                                ' disposed without a commit and neither helper entity is kept.
                                Return
                            End If

                            ' Initialize the sweep options, specifying where we want
                            ' the resulting solid to be anchored and the base point
                            ' for the sweep
                            'Create sweepoption object
                            Dim sbld As New SweepOptionsBuilder

                            ' Aligning the profile to the path turns the circle perpendicular to
                            ' the line; the base point at the line start and banking complete the
                            ' sweep settings.
                            sbld.Align = SweepOptionsAlignOption.AlignSweepEntityToPath

                            sbld.BasePoint = e2.StartPoint

                            sbld.Bank = True

                            ' Create the new 3D solid and set its properties
                            Dim sol As New Solid3d
                            ' If creating the solid throws, control goes to the Catch below and no
                            ' solid is added.
                            sol.CreateSweptSolid(e1, e2, sbld.ToSweepOptions())


                            'aligniramo solid tako da sjecišne tocke budu u UCS-u

                            Dim currentOrigin As Vector3d = New Vector3d(1, 0, 0)
                            ' Source and target axes are identical, so the matrix built below is a
                            ' pure translation that moves the solid's centroid onto the midpoint
                            ' newop without turning it; the currentOrigin and newOrigin vectors
                            ' fill the Y-axis slots of AlignCoordinateSystem.
                            Dim currentXAxis As Vector3d = New Vector3d(0, 1, 0)
                            Dim currentZAxis As Vector3d = New Vector3d(0, 0, 1)

                            Dim newOrigin As Vector3d = New Vector3d(1, 0, 0)
                            Dim newXAxis As Vector3d = New Vector3d(0, 1, 0)
                            Dim newZAxis As Vector3d = New Vector3d(0, 0, 1)
                            Dim newop As Point3d

                            ' Example: p2 at (0,0,0) and p4 at (30,40,0) give newop (15,20,0), so
                            ' the solid's centroid is shifted there.
                            newop = New Point3d((p2.X + p4.X) / 2, (p2.Y + p4.Y) / 2, (p2.Z + p4.Z) / 2) 'sredina linijskog segmenta

                            Dim transf1 As Matrix3d = Matrix3d.AlignCoordinateSystem(
                                sol.MassProperties.Centroid, currentXAxis,
                                currentOrigin, currentZAxis, newop, newXAxis, newOrigin,
                                newZAxis)

                            ' After this move the solid is centred on the picked segment, whatever
                            ' offset the sweep produced.
                            sol.TransformBy(transf1)


                            ' Add the new object to the block table record and the transaction
                            Dim blockTable_sp As BlockTable =
                                 tr.GetObject(doc1.Database.BlockTableId,
                                                OpenMode.ForRead)
                            ' The solid is appended and registered with the inner transaction
                            ' before its ObjectId is handed to izmjena_lejer_solida and XDATA_,
                            ' because a new Solid3d has no valid id until it is in the database.
                            CType(tr.GetObject(blockTable_sp(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(sol)

                            tr.AddNewlyCreatedDBObject(sol, True)

                            izmjena_lejer_solida(sol.ObjectId)


                            ' The length uses only X and Y, so a height difference between the
                            ' points is ignored. Example: p2 (0,0) and p4 (30,40) give 900 and
                            ' 1600, so luk is 50.
                            Dim x1 As Decimal = (p2.X - p4.X) ^ 2
                            Dim y1 As Decimal = (p2.Y - p4.Y) ^ 2

                            Dim luk As Decimal
                            luk = Math.Round(CDec(Math.Sqrt(x1 + y1)), 2)

                            Dim duljina_jedna As Double

                            ' Half the length, 25 in the example, is written twice, joined by ";",
                            ' into two of the fields passed below.
                            duljina_jedna = luk / 2

                            Dim duljina_ukupno As Double

                            ' The total length is scaled by 0.01 and rounded to two places, so 50
                            ' becomes 0.5.
                            duljina_ukupno = CDbl(luk) * 0.01
                            duljina_ukupno = Math.Round(duljina_ukupno, 2)

                            ' XDATA_ receives the solid's id and, in order: the half-length pair,
                            ' two zeros, the pair again, two zeros, the "DN " label built from
                            ' PROFIL_PUBLIC, the module's Tip_kan, Mat_kan and Pro_kan values,
                            ' fixed type names, the scaled total length, and two fixed class
                            ' names.
                            XDATA_(sol.ObjectId, "ISSObjekt3D", (duljina_jedna.ToString & ";" & duljina_jedna.ToString),
                          "0", "0", (duljina_jedna.ToString & ";" & duljina_jedna.ToString),
                          "0", "0",
                                   "DN " & PROFIL_PUBLIC,
                          Tip_kan,
                          Mat_kan,
                          Pro_kan,
                          "Spojnica",
                          "ISSOspojnica_",
                          duljina_ukupno.ToString,
                          "IssObjekt", "IssObjekt")

                            ' This commit is what keeps the solid; any exception before it skips
                            ' the commit.
                            tr.Commit()

                        Catch ex As System.Exception
                            ' The error is only reported; execution continues after the Using, so
                            ' the helpers are still erased and trans is still committed.
                            ed1.WriteMessage(vbLf & "Problem creating the connector: " & ex.Message)
                        End Try

                    End Using

                    'sad brisem krug i linijski segment
                    Krug.Erase()
                    ' Erasing the line and circle inside trans after the sweep leaves only the
                    ' solid in the drawing once trans commits.
                    line1.Erase()

                    ' Committing trans writes the erasures and, through the nested transaction,
                    ' the solid.
                    trans.Commit()
                    trans.Dispose()

                End Using
            End If
        End If
    End Sub



End Module
