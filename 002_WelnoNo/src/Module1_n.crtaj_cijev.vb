' Builds a pipe as a 3D solid in the active AutoCAD drawing between two picked points, adds three
' rings stacked outward past one chosen end, unites the rings into the pipe and then tags the pipe
' with XDATA. The single routine draws temporary circles and lines into model space in an outer
' transaction. It sweeps them into solids in nested transactions and erases the temporaries before
' the outer commit. The size string sets both the pipe radius and, through text lookup tables, the
' ring dimensions. provjeri_materijal and lejer run first, and RadioButton10 on mypalleteWD
' decides which end gets the rings and which way they step.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Friend Module Module1_n

#Region "cijev_pr"
    ''' <summary>
    ''' prefix is used twice: as a number for the pipe radius and as text compared with the table
    ''' keys "32" to "250", so it must be written exactly like a key (not "110.0") for the rings to
    ''' get non-zero sizes.
    ''' </summary>
    Public Sub crtaj_cijev(ByVal prefix As String)    'Blok sa pomocnim crtanjem
        provjeri_materijal()
        lejer()
        Dim prefix_d As Double
        ' Implicit String-to-Double conversion, so a non-numeric prefix throws here, before any
        ' point is asked for.
        prefix_d = prefix
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim acBlkTbl As BlockTable
        Dim acBlkTblRec As BlockTableRecord

        Dim res1, res2 As Point3d
        Dim pntStart As New PromptPointOptions("")

        pntStart.Message = vbLf & "Oznaci prvu tocku: "
        Dim pres1 As PromptPointResult = doc.Editor.GetPoint(pntStart)
        res1 = pres1.Value
        Dim pt_1 As Point3d = New Point3d(res1.X, res1.Y, res1.Z)

        ' Only a Cancel status ends the command; the value copied above is not used after a
        ' cancel.
        If pres1.Status = PromptStatus.Cancel Then Exit Sub
        pntStart.Message = vbLf & "Oznaci drugu tocku: "
        ' With a base point the editor draws a rubber-band line from the first point while the
        ' second is picked.
        pntStart.UseBasePoint = True
        pntStart.BasePoint = pt_1
        Dim pres2 As PromptPointResult = doc.Editor.GetPoint(pntStart)
        res2 = pres2.Value
        Dim pt_2 As Point3d = New Point3d(res2.X, res2.Y, res2.Z)
        If pres2.Status = PromptStatus.Cancel Then Exit Sub

        ' The outer transaction owns every temporary entity: the centre line, the profile circle
        ' and each ring's circle and line. Nothing reaches the drawing unless its Commit near the
        ' end runs.
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()

            acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            '---------------------------------------------------------------------------------
            'crtanje centralne linije
            Dim acLine As Line
            ' The centre line is the sweep path, and the circle created below at pt_1 is the sweep
            ' profile; both are erased before the outer commit.
            acLine = New Line(pt_1, pt_2)
            acLine.SetDatabaseDefaults(db)

            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)
            ' sredina is the midpoint of the picked segment; the pipe's centroid is moved onto it
            ' after the sweep.
            Dim sredina As New Point3d(
                    ((pt_1.X + pt_2.X) / 2),
                    ((pt_1.Y + pt_2.Y) / 2),
                    ((pt_1.Z + pt_2.Z) / 2)
                    )

            ' osnova points from pt_2 back to pt_1 and has length distanc; each ring step is a
            ' scaled copy of it.
            Dim osnova As New Point3d(
                pt_1.X - pt_2.X,
                pt_1.Y - pt_2.Y,
                pt_1.Z - pt_2.Z
                )

            Dim saf As Double = 1.0#
            ' saf = 1 makes the ring steps go along osnova, beyond pt_1 and away from pt_2. saf =
            ' -1 makes them go beyond pt_2, away from pt_1. This must agree with the start end
            ' chosen from the same radio button further down.
            If mypalleteWD.RadioButton10.Checked = True Then
                saf = 1.0#
            Else
                saf = -1.0#
            End If

            Dim x As Double = pt_2.X - pt_1.X
            Dim y As Double = pt_2.Y - pt_1.Y
            Dim z As Double = pt_2.Z - pt_1.Z

            Dim eksponent As Double = 2
            ' eksponent is used only as the exponent, so this is the straight 3D distance between
            ' the picked points.
            Dim distanc As Double = Math.Sqrt(Math.Pow(x, eksponent) + Math.Pow(y, eksponent) + Math.Pow(z, eksponent))

            Dim acCirc As Circle = New Circle()
            acCirc.SetDatabaseDefaults(db)
            acCirc.Center = pt_1
            ' The radius is prefix times 0.05, so "110" gives a pipe radius of 5.5.
            acCirc.Radius = prefix_d * (0.1) * (0.5)
            acCirc.Visible = True
            acBlkTblRec.AppendEntity(acCirc)
            acTrans.AddNewlyCreatedDBObject(acCirc, True)

            Dim doc2 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim db2 As Database = doc2.Database
            Dim ed As Editor = doc2.Editor
            Dim circleId As ObjectId = acCirc.ObjectId
            Dim lineId As ObjectId = acLine.ObjectId

            ' tr starts while acTrans is still open, so it is nested. Its Commit only passes its
            ' changes up to acTrans, which must still commit for them to be saved.
            Dim tr As Transaction = db2.TransactionManager.StartTransaction()
            Using tr
                ' Any failure here discards the pipe, its rings and its XDATA and writes a
                ' message. Only the temporary circle and line are erased and
                ' committed.
                Try
                    Dim circleEnt As Entity = TryCast(tr.GetObject(circleId, OpenMode.ForRead), Entity)
                    Dim lineEnt As Curve = TryCast(tr.GetObject(lineId, OpenMode.ForRead), Curve)

                    ' Exit Sub leaves both Using blocks without any Commit, so the temporary line
                    ' and circle are rolled back with everything else.
                    If circleEnt Is Nothing OrElse lineEnt Is Nothing Then
                        ed.WriteMessage(vbLf & "Problem opening the selected entities.")
                        Exit Sub
                    End If

                    'crtanje cijevi
                    Dim bldr As New SweepOptionsBuilder()
                    ' The profile is aligned to the path and banked along it, with the path start
                    ' as the sweep base point.
                    bldr.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
                    bldr.BasePoint = lineEnt.StartPoint
                    bldr.Bank = True

                    Dim solid As Solid3d = New Solid3d()

                    solid.CreateSweptSolid(circleEnt, lineEnt,
                                           bldr.ToSweepOptions())
                    Dim vec1 As New Vector3d(1, 0, 0)    'x
                    Dim vec2 As New Vector3d(0, 1, 0)    'y
                    Dim vec3 As New Vector3d(0, 0, 1)    'z

                    Dim mp As Solid3dMassProperties = solid.MassProperties()
                    ' Both axis sets are the same, so this matrix is a pure translation that moves
                    ' the swept solid's centroid onto sredina. The pipe ends up centred on the
                    ' picked segment wherever the sweep placed it.
                    Dim trans As Matrix3d = Matrix3d.AlignCoordinateSystem(
                        mp.Centroid, vec2, vec1, vec3, sredina, vec2, vec1, vec3)

                    solid.TransformBy(trans)

                    Dim acBlkTbl2 As BlockTable
                    Dim acBlkTblRec2 As BlockTableRecord
                    acBlkTbl2 = tr.GetObject(db2.BlockTableId, OpenMode.ForRead)
                    acBlkTblRec2 = tr.GetObject(acBlkTbl2(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    acBlkTblRec2.AppendEntity(solid)
                    tr.AddNewlyCreatedDBObject(solid, True)

                    'find the angle of the plane
                    Dim p2dMcsCp As New Point2d(pt_1.X, pt_1.Y)
                    Dim p2dMcsNp As New Point2d(pt_2.X, pt_2.Y)
                    Dim vtrCp2Np As Vector2d = p2dMcsCp.GetVectorTo(p2dMcsNp)
                    Dim angle_ As Double = vtrCp2Np.Angle

                    '*************************************************************
                    ' do images of cilinders
                    Dim translacija_nakon_prve As Point3d = pt_1
                    Dim novipo As Point3d = pt_1

                    Dim novipon As Point3d = pt_1

                    If mypalleteWD.RadioButton10.Checked = True Then
                        translacija_nakon_prve = pt_1
                    Else
                        translacija_nakon_prve = pt_2
                    End If
                    Dim dimprirubnice As Double = 0.0#
                    Dim height_prirubnice As Double = 0.0#
                    Dim dimprirubnice2 As Double = 0.0#

                    Dim openingProfil As Double = 0.0#
                    Dim holewidth As Double = 0.0#
                    Dim hight_prirubnice As Double = 0.0#

                    ' Five tables keyed by the size text; a size not listed leaves the value at 0.
                    ' For "110" the ring lengths are 1.375, 4.125 and 0.825, and the ring
                    ' diameters are 12.375, 13.75 and 15.8125.
                    If (prefix = "32") Then dimprirubnice = 0.4
                    If (prefix = "50") Then dimprirubnice = 0.625
                    If (prefix = "56") Then dimprirubnice = 0.625
                    If (prefix = "70") Then dimprirubnice = 0.9375
                    If (prefix = "75") Then dimprirubnice = 0.9375
                    If (prefix = "80") Then dimprirubnice = 0.9375
                    If (prefix = "110") Then dimprirubnice = 1.375
                    If (prefix = "100") Then dimprirubnice = 1.375
                    If (prefix = "125") Then dimprirubnice = 1.5625
                    If (prefix = "160") Then dimprirubnice = 2.0001
                    If (prefix = "150") Then dimprirubnice = 2.0001
                    If (prefix = "200") Then dimprirubnice = 2.5001
                    If (prefix = "250") Then dimprirubnice = 3.1251

                    If (prefix = "32") Then height_prirubnice = 3.0#
                    If (prefix = "50") Then height_prirubnice = 3.375
                    If (prefix = "56") Then height_prirubnice = 3.375
                    If (prefix = "70") Then height_prirubnice = 3.75
                    If (prefix = "75") Then height_prirubnice = 3.75
                    If (prefix = "80") Then height_prirubnice = 3.75
                    If (prefix = "110") Then height_prirubnice = 4.125
                    If (prefix = "100") Then height_prirubnice = 4.125
                    If (prefix = "125") Then height_prirubnice = 4.6875
                    If (prefix = "160") Then height_prirubnice = 6
                    If (prefix = "150") Then height_prirubnice = 6
                    If (prefix = "200") Then height_prirubnice = 7.5
                    If (prefix = "250") Then height_prirubnice = 9.375

                    If (prefix = "32") Then dimprirubnice2 = 0.6
                    If (prefix = "50") Then dimprirubnice2 = 0.675
                    If (prefix = "56") Then dimprirubnice2 = 0.675
                    If (prefix = "70") Then dimprirubnice2 = 0.75
                    If (prefix = "75") Then dimprirubnice2 = 0.75
                    If (prefix = "80") Then dimprirubnice2 = 0.75
                    If (prefix = "110") Then dimprirubnice2 = 0.825
                    If (prefix = "100") Then dimprirubnice2 = 0.825
                    If (prefix = "125") Then dimprirubnice2 = 0.9375
                    If (prefix = "160") Then dimprirubnice2 = 1.2
                    If (prefix = "150") Then dimprirubnice2 = 1.2
                    If (prefix = "200") Then dimprirubnice2 = 1.5
                    If (prefix = "250") Then dimprirubnice2 = 1.875

                    If (prefix = "32") Then hight_prirubnice = 3.6
                    If (prefix = "50") Then hight_prirubnice = 5.625
                    If (prefix = "56") Then hight_prirubnice = 5.625
                    If (prefix = "70") Then hight_prirubnice = 8.4375
                    If (prefix = "75") Then hight_prirubnice = 8.4375
                    If (prefix = "80") Then hight_prirubnice = 8.4375
                    If (prefix = "110") Then hight_prirubnice = 12.375
                    If (prefix = "100") Then hight_prirubnice = 12.375
                    If (prefix = "125") Then hight_prirubnice = 14.0625
                    If (prefix = "160") Then hight_prirubnice = 17.9999
                    If (prefix = "150") Then hight_prirubnice = 17.9999
                    If (prefix = "200") Then hight_prirubnice = 22.4999
                    If (prefix = "250") Then hight_prirubnice = 28.1249

                    If (prefix = "32") Then holewidth = 4
                    If (prefix = "50") Then holewidth = 6.25
                    If (prefix = "56") Then holewidth = 6.25
                    If (prefix = "70") Then holewidth = 9.375
                    If (prefix = "75") Then holewidth = 9.375
                    If (prefix = "80") Then holewidth = 9.375
                    If (prefix = "110") Then holewidth = 13.75
                    If (prefix = "100") Then holewidth = 13.75
                    If (prefix = "125") Then holewidth = 15.625
                    If (prefix = "160") Then holewidth = 20
                    If (prefix = "150") Then holewidth = 20
                    If (prefix = "200") Then holewidth = 25
                    If (prefix = "250") Then holewidth = 31.25

                    If (prefix = "32") Then openingProfil = 4.6
                    If (prefix = "50") Then openingProfil = 7.1875
                    If (prefix = "56") Then openingProfil = 7.1875
                    If (prefix = "70") Then openingProfil = 10.7813
                    If (prefix = "75") Then openingProfil = 10.7813
                    If (prefix = "80") Then openingProfil = 10.7813
                    If (prefix = "110") Then openingProfil = 15.8125
                    If (prefix = "100") Then openingProfil = 15.8125
                    If (prefix = "125") Then openingProfil = 17.9688
                    If (prefix = "160") Then openingProfil = 23
                    If (prefix = "150") Then openingProfil = 23
                    If (prefix = "200") Then openingProfil = 28.75
                    If (prefix = "250") Then openingProfil = 35.9375

                    ' Runs once; on its only pass br = 0, so the rings start at the end chosen by
                    ' the radio button.
                    For br As Integer = 0 To 0 'cijev 150 e
                        If (br = 0) Then novipon = translacija_nakon_prve
                        ' Three rings laid end to end along the pipe axis, each one starting where
                        ' the one before it ended.
                        For i As Integer = 0 To 2
                            Dim koliko_cil As Double = 0.0#
                            Dim koliko_cil_height As Double = 0.0#

                            If (i = 0) Then koliko_cil = dimprirubnice
                            If (i = 1) Then koliko_cil = height_prirubnice
                            If (i = 2) Then koliko_cil = dimprirubnice2
                            If (i = 0) Then koliko_cil_height = hight_prirubnice
                            If (i = 1) Then koliko_cil_height = holewidth
                            If (i = 2) Then koliko_cil_height = openingProfil

                            ' tran = osnova * koliko_cil / distanc, a vector of length koliko_cil
                            ' along osnova. For a size not in the tables, koliko_cil is 0, mal
                            ' becomes infinite and tran becomes the zero vector, so the ring path
                            ' has no length.
                            Dim mal As Double = (distanc / koliko_cil)
                            Dim tran As New Autodesk.AutoCAD.Geometry.Point3d(osnova.X * (1 / mal), osnova.Y * (1 / mal), osnova.Z * (1 / mal))
                            ' Example: pt_1 (0,0,0), pt_2 (100,0,0), "110", radio checked. Then
                            ' osnova is (-100,0,0) and tran is (-1.375,0,0). Ring 0 runs from 0 to
                            ' -1.375, and its midpoint is -0.6875.
                            If (i = 0) Then
                                novipon = novipon

                                novipo = New Point3d(novipon.X + (tran.X * (saf)),
                                  novipon.Y + (tran.Y * (saf)),
                                  novipon.Z + (tran.Z * (saf)))

                                translacija_nakon_prve = New Point3d(
                                    ((novipon.X + novipo.X) / 2),
                                    ((novipon.Y + novipo.Y) / 2),
                                    ((novipon.Z + novipo.Z) / 2)
                                    )
                            End If

                            If (i = 1) Then
                                ' Last point added now becomes the First added point
                                novipon = novipo
                                novipo = New Point3d(novipon.X + (tran.X * (saf)),
                                  novipon.Y + (tran.Y * (saf)),
                                  novipon.Z + (tran.Z * (saf)))
                                translacija_nakon_prve = New Point3d(
                                    ((novipon.X + novipo.X) / 2),
                                    ((novipon.Y + novipo.Y) / 2),
                                    ((novipon.Z + novipo.Z) / 2)
                                    )
                            End If

                            ' With the same example, ring 1 runs from -1.375 to -5.5 and ring 2
                            ' from -5.5 to -6.325. Each ring's midpoint is then recalculated the
                            ' same way.
                            If (i = 2) Then
                                novipon = novipo
                                novipo = New Point3d(novipon.X + (tran.X * (saf)),
                                   novipon.Y + (tran.Y * (saf)),
                                   novipon.Z + (tran.Z * (saf)))

                                translacija_nakon_prve = New Point3d(
                                    ((novipon.X + novipo.X) / 2),
                                    ((novipon.Y + novipo.Y) / 2),
                                    ((novipon.Z + novipo.Z) / 2)
                                    )
                            End If

                            'disk of cilinder
                            Dim acCircd As Circle = New Circle()
                            ' The profile sits at the ring's start point with half the table
                            ' diameter, for example radius 6.1875 for the first "110" ring. Like
                            ' the pipe's temporaries, it is added through the outer transaction.
                            acCircd.SetDatabaseDefaults(db)
                            acCircd.Center = novipon
                            acCircd.Radius = koliko_cil_height / 2
                            acCircd.Visible = True
                            acBlkTblRec.AppendEntity(acCircd)
                            acTrans.AddNewlyCreatedDBObject(acCircd, True)

                            'linija
                            Dim acLnded As Line = New Line(novipon, novipo)
                            acLnded.SetDatabaseDefaults(db)
                            acBlkTblRec.AppendEntity(acLnded)
                            acTrans.AddNewlyCreatedDBObject(acLnded, True)

                            ' The ids are reused so that the nested transaction opens this ring's
                            ' temporary circle and line rather than the pipe's.
                            circleId = acCircd.ObjectId
                            lineId = acLnded.ObjectId

                            Using trd As Transaction = db2.TransactionManager.StartTransaction()
                                ' If a ring fails, a message is written and trd is disposed without
                                ' Commit. That ring's changes are rolled back and the loop carries
                                ' on with the next ring.
                                Try
                                    circleEnt = TryCast(trd.GetObject(circleId, OpenMode.ForRead), Entity)
                                    lineEnt = TryCast(trd.GetObject(lineId, OpenMode.ForRead), Curve)
                                    'crtanje cijevi
                                    Dim bldrd As New SweepOptionsBuilder()
                                    bldrd.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
                                    bldrd.BasePoint = lineEnt.StartPoint
                                    bldrd.Bank = True
                                    Dim solidt As Solid3d = New Solid3d()
                                    ' Same sweep settings as the pipe, using the ring's own
                                    ' profile and path.
                                    solidt.CreateSweptSolid(circleEnt, lineEnt, bldrd.ToSweepOptions())
                                    Dim vec1d As New Vector3d(1, 0, 0)    'x
                                    Dim vec2d As New Vector3d(0, 1, 0)    'y
                                    Dim vec3d As New Vector3d(0, 0, 1)    'z
                                    mp = solidt.MassProperties()
                                    ' Pure translation again, placing the ring's centroid on the
                                    ' midpoint computed for this ring.
                                    Dim transol As Matrix3d = Matrix3d.AlignCoordinateSystem(
                                               mp.Centroid, vec2d, vec1d, vec3d, translacija_nakon_prve, vec2d, vec1d, vec3d)
                                    solidt.TransformBy(transol)
                                    acBlkTbl2 = trd.GetObject(db2.BlockTableId, OpenMode.ForRead)
                                    acBlkTblRec2 = trd.GetObject(acBlkTbl2(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                                    acBlkTblRec2.AppendEntity(solidt)
                                    trd.AddNewlyCreatedDBObject(solidt, True)
                                    '*****************************************
                                    '******************************************
                                    solid.BooleanOperation(BooleanOperationType.BoolUnite, solidt)
                                    solidt.Erase()
                                    trd.Commit()
                                Catch ex As Exception
                                    ed.WriteMessage(vbLf & "Ring " & (i + 1).ToString & " was not added to the pipe: " & ex.Message)
                                End Try
                            End Using

                            ' Set on every ring pass from the module-level strLejer, so the pipe
                            ' ends up on that layer whether or not a ring failed.
                            solid.Layer = strLejer
                            ' The ring's temporary circle and line are erased in the outer
                            ' transaction, whether or not the ring was united.
                            acCircd.Erase()
                            acLnded.Erase()

                        Next
                    Next


                    '*************************************************************
                    'IZRACUN VOLUMENA ZA XDATA
                    Dim roundTo As Decimal = New Decimal(Math.Round(distanc, 2))
                    Dim new_Length As Double = Convert.ToDouble(Decimal.Divide(roundTo, New Decimal(2)))
                    Dim db_pipe As Double = Convert.ToDouble(roundTo) * 0.01
                    db_pipe = Math.Round(db_pipe, 2)

                    ' The pipe's ObjectId is valid here because solid was added to the database in
                    ' tr. Each length field is written as "new_Length;new_Length", and the profile
                    ' field is "DN " followed by PROFIL_PUBLIC.
                    XDATA_(solid.ObjectId, "ISSObjekt3D", (new_Length.ToString) + ";" + (new_Length.ToString), "0", "0",
                           (new_Length.ToString) + ";" + (new_Length.ToString), "0", "0", "DN " + PROFIL_PUBLIC,
                           Tip_kan, Mat_kan, Pro_kan, "Cijev", "ISSOcijev_", db_pipe.ToString, "IssObjekt", "IssObjekt")
                    '*************************************************************

                    tr.Commit()

                Catch ex As Exception
                    ' After this message the code falls through to the erasing below, so the outer
                    ' transaction still commits.
                    ed.WriteMessage(vbLf & "The pipe could not be created: " & ex.Message)
                End Try
            End Using

            ' The pipe's profile circle and centre line are removed before the outer Commit, so
            ' only the solid and its XDATA stay in the drawing.
            acCirc.Erase()
            acLine.Erase()
            acTrans.Commit()
            acTrans.Dispose()
        End Using

    End Sub
#End Region

End Module
