' Places a double 45-degree branch pipe fitting as an AutoCAD block reference and tags it with
' connection data. The fitting's block definition is drawn from line segments the first time a
' name is needed; later calls reuse the stored definition. The user drags the reference into place
' with the insertBlock jig. Only when identifikator equals 1 after the drag does the code attach
' the extended data, append the reference to model space and commit. Otherwise the transaction
' ends uncommitted, which also discards a block definition created in the same call. The size
' tables fill the module fields kf3 and kf4. The drawing also reads kf1, kf2, kfb1, kfb2, Mat_kan,
' Tip_kan and Pro_kan.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module Module1


    ''' <summary>
    ''' strdn is the size label in "main/branch" form, and decDNveci and decDNmanji are the same two
    ''' sizes as integers. The caller must keep them consistent: the block name comes from strdn
    ''' while the geometry and tables use the integers. dbRot is the rotation in radians, as
    ''' BlockReference.Rotation expects. imeLejera becomes part of the block name.
    ''' </summary>
    Public Sub DoubleBranche45(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim oDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim oDb As Database = oDoc.Database

        Dim sDN() As String
        ' strdn must contain a "/", otherwise sDN(1) throws; "110/75" splits into {"110", "75"}.
        sDN = strdn.Split("/")
        ' Both sizes are joined with no separator to form the block name suffix, so "110/75"
        ' becomes "11075".
        Dim nombrediam As String = sDN(0) & sDN(1)

        ' kf3 and kf4 are module fields, so both are reset here. A size pair that matches no table
        ' entry then leaves them at 0 instead of keeping values from an earlier call.
        kf3 = 0

        kf4 = 0
        ' For equal main and branch sizes only kf4 is set and kf3 stays 0. Each test is an
        ' independent If, but the pairs are distinct, so at most one entry matches.
        If decDNveci = 32 And decDNmanji = 32 Then
            kf4 = 9.0241
        End If
        If decDNveci = 50 And decDNmanji = 50 Then
            kf4 = 11.3171
        End If
        If decDNveci = 75 And decDNmanji = 75 Then
            kf4 = 16.0675
        End If
        If decDNveci = 110 And decDNmanji = 110 Then
            kf4 = 22.025
        End If
        If decDNveci = 125 And decDNmanji = 125 Then
            kf4 = 25.0284
        End If
        If decDNveci = 160 And decDNmanji = 160 Then
            kf4 = 32.0364
        End If
        If decDNveci = 200 And decDNmanji = 200 Then
            kf4 = 40.0455
        End If
        If decDNveci = 250 And decDNmanji = 250 Then
            kf4 = 50.0569
        End If

        '50/32
        If decDNveci = 50 And decDNmanji = 32 Then
            ' For reducing pairs the table sets both kf4 and kf3. kf3 shifts the fitting centre
            ' along the main run and is later added to or subtracted from the end coordinates.
            kf4 = 10.2969
            kf3 = 0.9
        End If

        '75/50
        If decDNveci = 75 And decDNmanji = 50 Then
            kf4 = 13.0848
            kf3 = 1.25
        End If

        '110/50
        If decDNveci = 110 And decDNmanji = 50 Then
            kf4 = 15.5597
            kf3 = 3.0
        End If

        '110/75
        If decDNveci = 110 And decDNmanji = 75 Then
            kf4 = 17.6049
            kf3 = 1.75
        End If

        '125/75
        If decDNveci = 125 And decDNmanji = 75 Then
            kf4 = 19.603
            kf3 = 2.5
        End If

        '125/110
        If decDNveci = 125 And decDNmanji = 110 Then
            kf4 = 23.0857
            kf3 = 0.75
        End If

        '160/110
        If decDNveci = 160 And decDNmanji = 110 Then
            kf4 = 25.5606
            kf3 = 2.5
        End If

        '160/125
        If decDNveci = 160 And decDNmanji = 125 Then
            kf4 = 27.5033
            kf3 = 1.75
        End If

        '200/160
        If decDNveci = 200 And decDNmanji = 160 Then
            kf4 = 34.8648
            kf3 = 2.0
        End If

        '250/200
        If decDNveci = 250 And decDNmanji = 200 Then
            kf4 = 43.581
            kf3 = 2.5
        End If

        Dim kfm As Double

        ' Main-run scale relative to size 32; VB's "/" gives a Double even for integers, so 110
        ' gives 3.4375.
        kfm = decDNveci / 32
        Dim kfmm As Double

        kfmm = decDNveci / decDNmanji
        Dim kfakm As Double

        ' Branch scale relative to size 32, so 75 gives 2.34375. Every branch length below is
        ' multiplied by this and every main-run length by kfm.
        kfakm = decDNmanji / 32

        ' pointC serves both as the block's base point and as the reference's starting position
        ' before the drag.
        Dim pointC As New Point3d(0.0, 0.0, 0.0)
        ' The whole operation runs in one transaction. It is committed only after a successful
        ' placement; leaving the Using block without Commit aborts everything done inside it.
        Using trB As Transaction = oDb.TransactionManager.StartTransaction()

            ' Abrir la tabla de bloques
            Dim btl As BlockTable = trB.GetObject(oDb.BlockTableId, OpenMode.ForRead)

            Dim btrr As BlockTableRecord

            Dim lineaa As Line
            Dim pointA1 As Point3d
            Dim pointA2 As Point3d
            Dim pointA3 As Point3d
            Dim pointA5 As Point3d
            Dim pointA6 As Point3d
            Dim pointA7 As Point3d
            Dim pointA8 As Point3d
            Dim pointA9 As Point3d
            Dim pointA11 As Point3d
            Dim pointA12 As Point3d
            Dim pointA13 As Point3d
            Dim pointA14 As Point3d
            Dim pointA15 As Point3d
            Dim pointA16 As Point3d
            Dim pointA17 As Point3d
            Dim pointA18 As Point3d
            Dim pointA19 As Point3d
            Dim pointA20 As Point3d
            Dim pointA21 As Point3d
            Dim pointA22 As Point3d
            Dim pointA23 As Point3d
            Dim pointA24 As Point3d
            Dim pointA25 As Point3d
            Dim pointA26 As Point3d
            Dim pointA27 As Point3d
            Dim pointA28 As Point3d
            Dim pointA29 As Point3d
            Dim pointA30 As Point3d
            Dim pointA34 As Point3d
            Dim pointda1 As Point3d
            Dim pointda2 As Point3d
            Dim pointda3 As Point3d
            Dim pointda4 As Point3d
            Dim pointda5 As Point3d
            Dim pointda6 As Point3d
            Dim pointda7 As Point3d
            Dim pointda8 As Point3d
            Dim pointda9 As Point3d
            Dim pointda11 As Point3d
            Dim pointda12 As Point3d
            Dim pointda13 As Point3d
            Dim pointda14 As Point3d
            Dim pointda15 As Point3d
            Dim pointda16 As Point3d
            Dim pointda21 As Point3d
            Dim pointda24 As Point3d
            Dim pointda25 As Point3d
            Dim pointda26 As Point3d

            Dim pointd1 As Point3d
            Dim pointd2 As Point3d
            Dim pointd3 As Point3d
            Dim pointd4 As Point3d
            Dim pointd5 As Point3d
            Dim pointd6 As Point3d
            Dim pointd7 As Point3d

            Dim btId As ObjectId
            Dim blefr As BlockReference

            ' Comprobar la tabla de bloques para el bloque requerido
            If btl.Has("ISSOdb45_REAL" & imeLejera & nombrediam) = False Then
                ' The block table was opened ForRead, so it must be upgraded before the new record
                ' can be added.
                btl.UpgradeOpen()
                ' Crear nuestro nuevo registro de bloque
                btrr = New BlockTableRecord()
                ' This name is the only key for reuse. Once a block with this name exists, later
                ' calls skip this drawing code, so changed scale fields have no effect on that
                ' name.
                btrr.Name = "ISSOdb45_REAL" & imeLejera & nombrediam
                ' PolarPoint is called with a base point, an angle in radians and a length. The
                ' angles used are multiples of 45 degrees: 0, pi/4, pi/2, 3pi/4, pi, 5pi/4, 3pi/2
                ' and 7pi/4. pointA1 is the fitting centre, kf3 to the right of the origin.
                pointA1 = PolarPoint(pointC, 0, kf3)
                ' pointA2 sits on the upper edge of the main body, half of its 3.2*kfm height
                ' above the centre.
                pointA2 = PolarPoint(pointA1, 1.57079633, 1.6 * kfm)
                pointA3 = PolarPoint(pointA2, 0, 1.6 * kfakm)
                ' pointA5 and pointA6 lie on the upper edge, left and right of the branch root.
                ' The upper branch's side lines are later joined to them.
                pointA5 = PolarPoint(pointA2, 3.14159265, 0.6627 * kfakm * kf2)
                pointA6 = PolarPoint(pointA2, 0, 3.2 * kfakm + 0.6627 * kfakm * kf2)
                ' Going out at 45 degrees from pointA3 gives pointA7, the centre of the upper
                ' branch's end. The branch length shrinks as kfb2 grows and scales with kf2.
                pointA7 = PolarPoint(pointA3, 0.785398164, (6.2409 - kfb2) * kfakm * kf2 + 0.4 * kfakm)
                ' pointA8 and pointA9 are the two corners of the branch end face, 4.6*kfakm apart
                ' and centred on pointA7. They are reached by going 2.3*kfakm at 315 degrees and
                ' then back 4.6*kfakm at 135 degrees.
                pointA8 = PolarPoint(pointA7, 5.49778714, 2.3 * kfakm)
                pointA9 = PolarPoint(pointA8, 2.35619449, 4.6 * kfakm)
                ' pointA11 to pointA18 step back from the end face along and across the branch
                ' axis to outline the socket at the branch end.
                pointA11 = PolarPoint(pointA8, 3.92699082, 0.4 * kfakm * kf2)
                pointA12 = PolarPoint(pointA11, 2.35619449, 0.3 * kfakm)
                pointA13 = PolarPoint(pointA12, 3.92699082, 2 * kfakm * kf2)
                pointA14 = PolarPoint(pointA13, 3.14159265, 0.5657 * kfakm)
                pointA15 = PolarPoint(pointA9, 3.92699082, 0.4 * kfakm * kf2)
                pointA16 = PolarPoint(pointA15, 5.49778714, 0.3 * kfakm)
                pointA17 = PolarPoint(pointA16, 3.92699082, 2 * kfakm * kf2)
                pointA18 = PolarPoint(pointA17, 4.71238898, 0.5657 * kfakm)
                ' The socket and end-face lines get colour index 50. Lines that skip the
                ' ColorIndex assignment keep the database defaults applied by SetDatabaseDefaults.
                lineaa = New Line(pointA8, pointA9)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA8, pointA11)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA9, pointA15)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA11, pointA15)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA12, pointA13)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA16, pointA17)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA13, pointA14)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA17, pointA18)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA13, pointA17)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA14, pointA18)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                ' These two lines have no colour set; they are the upper branch's side walls,
                ' running from the socket back to the main body.
                lineaa = New Line(pointA14, pointA6)
                lineaa.SetDatabaseDefaults(oDb)
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA18, pointA5)
                lineaa.SetDatabaseDefaults(oDb)
                btrr.AppendEntity(lineaa)
                ' pointda1 is the centre of the left end of the main run. Its distance from
                ' pointA1 is the same expression later stored as startx, minus kf3.
                pointda1 = PolarPoint(pointA1, 3.14159265, 0.6627 * kfakm * kf2 + (4.4 - kfb1) * kfm * kf1 + 0.4 * kfm)
                ' pointda2 and pointda3 are the bottom and top corners of the left end face,
                ' 3.2*kfm apart.
                pointda2 = PolarPoint(pointda1, 4.71238898, 1.6 * kfm)
                pointda3 = PolarPoint(pointda2, 1.57079633, 3.2 * kfm)
                lineaa = New Line(pointda2, pointda3)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                ' The following points step right from the left end face to outline the socket.
                ' pointd1 and pointd2 are its inner bottom and top corners.
                pointda4 = PolarPoint(pointda2, 5.49778714, 0.5657 * kfm)
                lineaa = New Line(pointda2, pointda4)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda5 = PolarPoint(pointda4, 0, 2 * kfm * kf1)
                lineaa = New Line(pointda4, pointda5)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda6 = PolarPoint(pointda5, 4.71238898, 0.3 * kfm)
                lineaa = New Line(pointda5, pointda6)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointd1 = PolarPoint(pointda6, 0, 0.4 * kfm * kf1)
                lineaa = New Line(pointda6, pointd1)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda7 = PolarPoint(pointda3, 0.78539816, 0.5657 * kfm)
                lineaa = New Line(pointda3, pointda7)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda15 = PolarPoint(pointda7, 0, 2 * kfm * kf1)
                lineaa = New Line(pointda7, pointda15)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda8 = PolarPoint(pointda15, 1.57079633, 0.3 * kfm)
                lineaa = New Line(pointda15, pointda8)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointd2 = PolarPoint(pointda8, 0, 0.4 * kfm * kf1)
                lineaa = New Line(pointda8, pointd2)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointda6, pointda8)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointda4, pointda7)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointd1, pointd2)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                ' pointd3 and pointd4 sit 0.7*kfm inside the socket's inner corners, where the
                ' body walls start.
                pointd3 = PolarPoint(pointd2, 4.71238898, 0.7 * kfm)
                pointd4 = PolarPoint(pointd1, 1.57079633, 0.7 * kfm)
                ' pointda9 is the centre of the right end of the main run. Its distance from
                ' pointA1 matches the endx expression minus kf3, and the right socket below
                ' mirrors the left one.
                pointda9 = PolarPoint(pointA1, 0, 3.8627000000000002 * kfakm + (4.4 - kfb1) * kfm * kf1 + 0.4 * kfm)
                pointda16 = PolarPoint(pointda9, 4.71238898, 2.3 * kfm)
                pointda11 = PolarPoint(pointda16, 1.57079633, 4.6 * kfm)
                lineaa = New Line(pointda16, pointda11)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda12 = PolarPoint(pointda16, 3.14159265, 0.4 * kfm * kf1)
                lineaa = New Line(pointda16, pointda12)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda13 = PolarPoint(pointda12, 1.57079633, 0.3 * kfm)
                lineaa = New Line(pointda12, pointda13)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointd5 = PolarPoint(pointda13, 3.14159265, 2 * kfm * kf1)
                lineaa = New Line(pointda13, pointd5)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda14 = PolarPoint(pointd5, 2.35619449, 0.5657 * kfm)
                lineaa = New Line(pointd5, pointda14)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda21 = PolarPoint(pointda11, 3.14159265, 0.4 * kfm * kf1)
                lineaa = New Line(pointda11, pointda21)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda24 = PolarPoint(pointda21, 4.71238898, 0.3 * kfm)
                lineaa = New Line(pointda21, pointda12)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda25 = PolarPoint(pointda24, 3.14159265, 2 * kfm * kf1)
                lineaa = New Line(pointda24, pointda25)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                pointda26 = PolarPoint(pointda25, 3.92699082, 0.5657 * kfm)
                lineaa = New Line(pointda25, pointda26)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointd5, pointda25)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointda14, pointda26)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                ' The lower branch mirrors the upper one across the main axis. It starts at
                ' pointd6, 1.6*kfm below the centre, and runs out at 315 degrees instead of 45
                ' degrees.
                pointd6 = PolarPoint(pointA1, 4.71238898, 1.6 * kfm)
                pointd7 = PolarPoint(pointd6, 0, 1.6 * kfakm)
                pointA19 = PolarPoint(pointd6, 3.14159265, 0.6627 * kfakm * kf2)
                pointA20 = PolarPoint(pointd6, 0, 3.2 * kfakm + 0.6627 * kfakm * kf2)
                pointA21 = PolarPoint(pointd7, 5.49778714, (6.2409 - kfb2) * kfakm * kf2 + 0.4 * kfakm)
                pointA22 = PolarPoint(pointA21, 3.92699082, 2.3 * kfakm)
                ' pointA30 is computed before pointA23 to pointA29 because pointA27 is measured
                ' from it.
                pointA30 = PolarPoint(pointA22, 0.78539816, 4.6 * kfakm)
                pointA23 = PolarPoint(pointA22, 2.35619449, 0.4 * kfakm * kf2)
                pointA24 = PolarPoint(pointA23, 0.78539816, 0.3 * kfakm)
                pointA25 = PolarPoint(pointA24, 2.35619449, 2.0 * kfakm * kf2)
                pointA26 = PolarPoint(pointA25, 1.57079633, 0.5657 * kfakm)
                pointA27 = PolarPoint(pointA30, 2.35619449, 0.4 * kfakm * kf2)
                pointA28 = PolarPoint(pointA27, 3.92699082, 0.3 * kfakm)
                pointA29 = PolarPoint(pointA28, 2.35619449, 2.0 * kfakm * kf2)
                pointA34 = PolarPoint(pointA29, 3.14159265, 0.5657 * kfakm)
                lineaa = New Line(pointA22, pointA30)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA22, pointA23)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA30, pointA27)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA23, pointA27)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA24, pointA25)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA28, pointA29)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA25, pointA26)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA29, pointA34)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA25, pointA29)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA26, pointA34)
                lineaa.SetDatabaseDefaults(oDb)
                lineaa.ColorIndex = 50
                btrr.AppendEntity(lineaa)
                ' The last six uncoloured lines close the outline: branch walls to the body edges,
                ' and socket wall points to the nearest branch wall points.
                lineaa = New Line(pointA26, pointA19)
                lineaa.SetDatabaseDefaults(oDb)
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA34, pointA20)
                lineaa.SetDatabaseDefaults(oDb)
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointd4, pointA19)
                lineaa.SetDatabaseDefaults(oDb)
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointA20, pointda14)
                lineaa.SetDatabaseDefaults(oDb)
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointd3, pointA5)
                lineaa.SetDatabaseDefaults(oDb)
                btrr.AppendEntity(lineaa)
                lineaa = New Line(pointda26, pointA6)
                lineaa.SetDatabaseDefaults(oDb)
                btrr.AppendEntity(lineaa)
                ' The definition is marked non-explodable so that references to it cannot be
                ' broken into loose lines.
                btrr.Explodable = False

                ' Añadir el registro nuevo a la tabla de bloques

                btl.Add(btrr)
                ' The new record must be registered with the transaction as well as added to the
                ' table. It is then committed or rolled back together with the reference.
                trB.AddNewlyCreatedDBObject(btrr, True)
                ' The block is looked up again by name to get its id, the same way the reuse
                ' branch does.
                btId = btl(btrr.Name)
                blefr = New BlockReference(pointC, btId)

                ' identifikator is reset before the drag so that a value of 1 left over from an
                ' earlier placement cannot trigger insertion.
                identifikator = 0
                ' Rotation is applied before the drag so the jig shows the fitting already turned
                ' to dbRot.
                blefr.Rotation = dbRot

                Dim insertJig As New insertBlock(blefr)
                oDoc.Editor.Drag(insertJig)

                ' Only the value 1 leads to insertion. For any other value the transaction is not
                ' committed, so a block definition created above is rolled back as well.
                If identifikator = 1 Then
                    ' Crear un registro de aplicación Xdata
                    Dim rata As RegAppTable = trB.GetObject(oDb.RegAppTableId, OpenMode.ForRead)

                    If rata.Has("ISSObjekt") = False Then
                        rata.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rata.Add(ratr)
                        trB.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    Dim povdn As String
                    Dim startx As Double
                    Dim starty As Double
                    Dim endx As Double
                    Dim endy As Double
                    Dim premerx As Double
                    Dim premery As Double
                    Dim rbData As TypedValue()
                    ' The label defaults to strdn unchanged. For any material other than "SML" or
                    ' "As", or any pair not listed, such as "250/200", the label stays as given.
                    povdn = strdn

                    ' For material "SML", several nominal sizes are relabelled, so "110/75"
                    ' becomes "100/80".
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        povdn = "80/80"
                    End If
                    If strdn = "110/110" And Mat_kan = "SML" Then
                        povdn = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "SML" Then
                        povdn = "150/150"
                    End If
                    If strdn = "75/50" And Mat_kan = "SML" Then
                        povdn = "80/50"
                    End If
                    If strdn = "110/50" And Mat_kan = "SML" Then
                        povdn = "100/50"
                    End If
                    If strdn = "110/75" And Mat_kan = "SML" Then
                        povdn = "100/80"
                    End If
                    If strdn = "125/75" And Mat_kan = "SML" Then
                        povdn = "125/80"
                    End If
                    If strdn = "125/110" And Mat_kan = "SML" Then
                        povdn = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "SML" Then
                        povdn = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "SML" Then
                        povdn = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "SML" Then
                        povdn = "200/150"
                    End If

                    ' For material "As", different relabelling applies, so "110/75" becomes
                    ' "100/70" and "50/50" becomes "56/56".
                    If strdn = "50/50" And Mat_kan = "As" Then
                        povdn = "56/56"
                    End If
                    If strdn = "75/75" And Mat_kan = "As" Then
                        povdn = "70/70"
                    End If
                    If strdn = "110/110" And Mat_kan = "As" Then
                        povdn = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "As" Then
                        povdn = "150/150"
                    End If

                    If strdn = "50/32" And Mat_kan = "As" Then
                        povdn = "56/32"
                    End If
                    If strdn = "75/50" And Mat_kan = "As" Then
                        povdn = "70/56"
                    End If
                    If strdn = "110/50" And Mat_kan = "As" Then
                        povdn = "100/56"
                    End If
                    If strdn = "110/75" And Mat_kan = "As" Then
                        povdn = "100/70"
                    End If
                    If strdn = "125/75" And Mat_kan = "As" Then
                        povdn = "125/70"
                    End If
                    If strdn = "125/110" And Mat_kan = "As" Then
                        povdn = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "As" Then
                        povdn = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "As" Then
                        povdn = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "As" Then
                        povdn = "200/150"
                    End If

                    ' startx equals the distance from the origin to the left end centre pointda1:
                    ' that point lies the full expression left of pointA1, which itself sits kf3
                    ' right of the origin.
                    startx = 0.6627 * kfakm * kf2 + (4.4 - kfb1) * kfm * kf1 + 0.4 * kfm - kf3
                    ' starty uses the same expression as endy, so both run ends carry the same
                    ' second value.
                    starty = 2.4 * kfm * kf1 + 0.4 * kfm
                    ' endx equals the x of the right end centre pointda9, which is kf3 plus its
                    ' distance from pointA1.
                    endx = 3.8627000000000002 * kfakm + (4.4 - kfb1) * kfm * kf1 + 0.4 * kfm + kf3
                    endy = 2.4 * kfm * kf1 + 0.4 * kfm
                    ' premerx comes straight from the size table, for example 17.6049 for 110/75.
                    ' It is 0 for a pair the table does not list.
                    premerx = kf4
                    ' premery mirrors starty but uses the branch scale kfakm and kf2 instead of
                    ' kfm and kf1.
                    premery = 2.4 * kfakm * kf2 + 0.4 * kfakm
                    ' The extended data is a group code 1001 application name followed by group
                    ' code 1000 strings. The entries are positional and carry no keys, so their
                    ' order is all that identifies them. Each coordinate pair is written "x;y"
                    ' with the default number format, and the same premerx;premery pair is written
                    ' twice, once per branch.
                    rbData = {
                                 New TypedValue(1001, "ISSObjekt"),
                                  New TypedValue(1000, startx.ToString & ";" & starty.ToString),
                                  New TypedValue(1000, "0;0"),
                                  New TypedValue(1000, premerx.ToString & ";" & premery.ToString),
                                  New TypedValue(1000, endx.ToString & ";" & endy.ToString),
                                   New TypedValue(1000, premerx.ToString & ";" & premery.ToString),
                                  New TypedValue(1000, "0;0"),
                                  New TypedValue(1000, "DN " & povdn),
                                  New TypedValue(1000, Tip_kan),
                                  New TypedValue(1000, Mat_kan),
                                  New TypedValue(1000, Pro_kan),
                                  New TypedValue(1000, "DR45"),
                                  New TypedValue(1000, "ISSOdb45_"),
                                  New TypedValue(1000, "0"),
                                  New TypedValue(1000, "IssObjekt"),
                                  New TypedValue(1000, "IssObjekt")
                                }


                    ' Setting XData requires the application name registered just above.
                    blefr.XData = New ResultBuffer(rbData)

                    ' Ingresar el bloque en el espacio del modelo
                    blefr.Position = New Point3d(blefr.Position.X, blefr.Position.Y, 0.0)
                    ' id del bloque ingresar en el espacio del modelo
                    Dim btrI As BlockTableRecord = trB.GetObject(btl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btrI.Origin = pointC
                    ' The reference is added to model space only after a successful drag, so a
                    ' cancelled placement leaves nothing in the drawing.
                    btrI.AppendEntity(blefr)

                    ' The reference must be registered with the transaction as a new object before
                    ' the commit, or it is not kept.
                    trB.AddNewlyCreatedDBObject(blefr, True)
                    rata.Dispose()
                    ' Confirmar los cambios
                    trB.Commit()
                    trB.Dispose()
                Else
                    ' A cancelled reference was never added to the database, so it is disposed
                    ' here explicitly.
                    blefr.Dispose()
                End If

            Else
                ' When the block already exists, its stored geometry is reused as is. Only the
                ' reference, its placement and its extended data are produced in this branch.
                Dim nblock As String
                nblock = "ISSOdb45_REAL" & imeLejera & nombrediam
                btId = btl(nblock)
                ' The new reference starts at the origin; its final position comes from the drag.
                blefr = New BlockReference(pointC, btId)

                ' identifikator is reset before the drag here too, so the check after it reflects
                ' only this placement.
                identifikator = 0
                blefr.Rotation = dbRot
                Dim insertJig As New insertBlock(blefr)
                oDoc.Editor.Drag(insertJig)

                ' A cancelled or failed placement skips all writes, and the uncommitted
                ' transaction leaves the drawing unchanged.
                If identifikator = 1 Then
                    ' Crear un registro de aplicación Xdata
                    Dim rat As RegAppTable = trB.GetObject(oDb.RegAppTableId, OpenMode.ForRead)

                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        trB.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    Dim povdn As String
                    Dim startx As Double
                    Dim starty As Double
                    Dim endx As Double
                    Dim endy As Double
                    Dim premerx As Double
                    Dim premery As Double
                    Dim rbData As TypedValue()
                    ' The label mapping and extended data below repeat the other branch exactly,
                    ' so a change to either must be made in both.
                    povdn = strdn


                    If strdn = "75/75" And Mat_kan = "SML" Then
                        povdn = "80/80"
                    End If
                    If strdn = "110/110" And Mat_kan = "SML" Then
                        povdn = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "SML" Then
                        povdn = "150/150"
                    End If
                    If strdn = "75/50" And Mat_kan = "SML" Then
                        povdn = "80/50"
                    End If
                    If strdn = "110/50" And Mat_kan = "SML" Then
                        povdn = "100/50"
                    End If
                    If strdn = "110/75" And Mat_kan = "SML" Then
                        povdn = "100/80"
                    End If
                    If strdn = "125/75" And Mat_kan = "SML" Then
                        povdn = "125/80"
                    End If
                    If strdn = "125/110" And Mat_kan = "SML" Then
                        povdn = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "SML" Then
                        povdn = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "SML" Then
                        povdn = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "SML" Then
                        povdn = "200/150"
                    End If

                    If strdn = "50/50" And Mat_kan = "As" Then
                        povdn = "56/56"
                    End If
                    If strdn = "75/75" And Mat_kan = "As" Then
                        povdn = "70/70"
                    End If
                    If strdn = "110/110" And Mat_kan = "As" Then
                        povdn = "100/100"
                    End If
                    If strdn = "160/160" And Mat_kan = "As" Then
                        povdn = "150/150"
                    End If

                    If strdn = "50/32" And Mat_kan = "As" Then
                        povdn = "56/32"
                    End If
                    If strdn = "75/50" And Mat_kan = "As" Then
                        povdn = "70/56"
                    End If
                    If strdn = "110/50" And Mat_kan = "As" Then
                        povdn = "100/56"
                    End If
                    If strdn = "110/75" And Mat_kan = "As" Then
                        povdn = "100/70"
                    End If
                    If strdn = "125/75" And Mat_kan = "As" Then
                        povdn = "125/70"
                    End If
                    If strdn = "125/110" And Mat_kan = "As" Then
                        povdn = "125/100"
                    End If
                    If strdn = "160/110" And Mat_kan = "As" Then
                        povdn = "150/100"
                    End If
                    If strdn = "160/125" And Mat_kan = "As" Then
                        povdn = "150/125"
                    End If
                    If strdn = "200/160" And Mat_kan = "As" Then
                        povdn = "200/150"
                    End If

                    ' The coordinates again depend on the current kf1, kf2 and kfb1. They can
                    ' differ from the geometry stored in the existing block if those fields
                    ' changed since it was built.
                    startx = 0.6627 * kfakm * kf2 + (4.4 - kfb1) * kfm * kf1 + 0.4 * kfm - kf3
                    starty = 2.4 * kfm * kf1 + 0.4 * kfm
                    endx = 3.8627000000000002 * kfakm + (4.4 - kfb1) * kfm * kf1 + 0.4 * kfm + kf3
                    endy = 2.4 * kfm * kf1 + 0.4 * kfm
                    premerx = kf4
                    premery = 2.4 * kfakm * kf2 + 0.4 * kfakm
                    ' The extended data layout must stay identical to the one in the other branch.
                    rbData = {
                                 New TypedValue(1001, "ISSObjekt"),
                                  New TypedValue(1000, startx.ToString & ";" & starty.ToString),
                                  New TypedValue(1000, "0;0"),
                                  New TypedValue(1000, premerx.ToString & ";" & premery.ToString),
                                  New TypedValue(1000, endx.ToString & ";" & endy.ToString),
                                   New TypedValue(1000, premerx.ToString & ";" & premery.ToString),
                                  New TypedValue(1000, "0;0"),
                                  New TypedValue(1000, "DN " & povdn),
                                  New TypedValue(1000, Tip_kan),
                                  New TypedValue(1000, Mat_kan),
                                  New TypedValue(1000, Pro_kan),
                                  New TypedValue(1000, "DR45"),
                                  New TypedValue(1000, "ISSOdb45_"),
                                  New TypedValue(1000, "0"),
                                  New TypedValue(1000, "IssObjekt"),
                                  New TypedValue(1000, "IssObjekt")
                                }

                    ' The extended data is attached before the reference joins the database, just
                    ' as in the creation branch.
                    blefr.XData = New ResultBuffer(rbData)

                    ' Ingresar el bloque en el espacio del modelo
                    blefr.Position = New Point3d(blefr.Position.X, blefr.Position.Y, 0.0)
                    ' id del bloque ingresar en el espacio del modelo
                    Dim btrI2 As BlockTableRecord = trB.GetObject(btl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Z was forced to 0 above, so only the dragged X and Y carry over into model
                    ' space.
                    btrI2.AppendEntity(blefr)
                    trB.AddNewlyCreatedDBObject(blefr, True)
                    rat.Dispose()
                    ' Confirmar los cambios
                    trB.Commit()
                    trB.Dispose()

                Else
                    ' The unused reference is disposed here because it was never handed to the
                    ' database.
                    blefr.Dispose()
                End If
            End If

        End Using
    End Sub

End Module
