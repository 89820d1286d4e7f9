' Draws a 45-degree branch fitting for a "larger/smaller" DN pair and inserts it into model space
' as a block reference that cannot be exploded. The block definition is built only when no block
' of that name exists yet. Its outline is drawn with PolarPoint from an origin shifted right by
' kf3: the run ends scale by the larger size over 32 and the branch socket by the smaller size
' over 32. Every inserted reference, new block or not, gets the same 16-entry XData. That XData
' comes from the result string of ISSdllv17.racunanje_REVbranche45_S, the size label, and the
' Tip_kan, Mat_kan and Pro_kan values. Placement reads centralna_tocka, rotacija, udaljenost5 and
' strLejer from outside the method, so these must be set before the call.
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.DatabaseServices
Imports System.Reflection
Imports Zwsoft.Zwcad.ApplicationServices
Imports Zwsoft.Zwcad.Windows

Partial Public Module Module1

    ''' <summary>
    ''' strdn must hold at least two parts separated by "/", and decDNveci and decDNmanji are
    ''' expected to be the same two sizes as integers. dbRot is in radians and becomes the reference
    ''' rotation. imeLejera only goes into the block name; the layer itself comes from strLejer.
    ''' </summary>
    Public Sub Branche45forBrancheElbow_1(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)

        ' Works on the active document, so a drawing must be open when this runs.
        Dim acCadDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acCadDoc.Database
        ' For "110/75" this gives {"110","75"}, and the block name suffix becomes "11075". A strdn
        ' without "/" has one part, so reading arrdndn(1) throws before anything is drawn.
        Dim arrdndn() As String = strdn.Split("/")

        'naziv bloka
        Dim strNazivBloka As String = arrdndn(0) & arrdndn(1)

        ' kf3 and kf4 are held outside this method and keep their last value, so both are zeroed
        ' first. A DN pair matching none of the cases below then leaves both at zero instead of
        ' reusing the previous fitting's numbers.
        kf3 = 0
        kf4 = 0

        ' Equal-size pairs set only kf4, so kf3 stays 0 and the geometry starts at the block
        ' origin. Each pair matches at most one of these Ifs.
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

        ' Reducing pairs also set kf3, which shifts the whole drawing right along X by that amount
        ' (see t0). kf4 is not used in the geometry; it only feeds the calculation that fills the
        ' XData.
        If decDNveci = 50 And decDNmanji = 32 Then
            kf4 = 10.2969
            kf3 = 0.9
        End If

        If decDNveci = 75 And decDNmanji = 50 Then
            kf4 = 13.0848
            kf3 = 1.25
        End If

        If decDNveci = 110 And decDNmanji = 50 Then
            kf4 = 15.5597
            kf3 = 3
        End If

        If decDNveci = 110 And decDNmanji = 75 Then
            kf4 = 17.6049
            kf3 = 1.75
        End If

        If decDNveci = 125 And decDNmanji = 75 Then
            kf4 = 19.603
            kf3 = 2.5
        End If

        If decDNveci = 125 And decDNmanji = 110 Then
            kf4 = 23.0857
            kf3 = 0.75
        End If

        If decDNveci = 160 And decDNmanji = 110 Then
            kf4 = 25.5606
            kf3 = 2.5
        End If

        If decDNveci = 160 And decDNmanji = 125 Then
            kf4 = 27.5033
            kf3 = 1.75
        End If

        If decDNveci = 200 And decDNmanji = 160 Then
            kf4 = 34.8648
            kf3 = 2.0
        End If

        If decDNveci = 250 And decDNmanji = 200 Then
            kf4 = 43.581
            kf3 = 2.5
        End If

        Dim kkd As Double
        Dim kds As Double
        Dim kr As Double

        ' Scale factors relative to size 32: for 110/75, kr = 110/32 = 3.4375 (main run ends) and
        ' kds = 75/32 = 2.34375 (branch socket). Integer division by / in VB yields a Double here,
        ' so no truncation occurs.
        kr = decDNveci / 32
        kkd = decDNveci / decDNmanji
        kds = decDNmanji / 32

        ' Origin of the block geometry. The first branch also assigns it to the model space
        ' origin.
        Dim tockaPesto As Point3d = New Point3d(0.0, 0.0, 0.0)
        ' The insertion point is stepped back from centralna_tocka by udaljenost5, in the
        ' direction opposite rotacija (rotacija + π).
        Dim centralnaTocka As Point3d = PolarPoint(centralna_tocka, rotacija + 3.14159265, udaljenost5)

        ' These points are only assigned when the block definition is created; the reuse branch
        ' never touches them.
        Dim t1 As Point3d
        Dim t2 As Point3d
        Dim t3 As Point3d
        Dim tE1 As Point3d
        Dim TO1 As Point3d
        Dim tU1 As Point3d
        Dim tO2 As Point3d
        Dim tU2 As Point3d
        Dim tU3 As Point3d
        Dim tU4 As Point3d
        Dim TO5 As Point3d
        Dim tO6 As Point3d
        Dim tU5 As Point3d
        Dim tU6 As Point3d
        Dim TO7 As Point3d
        Dim TO8 As Point3d
        Dim TO9 As Point3d
        Dim TO10 As Point3d
        Dim TO11 As Point3d
        Dim TO12 As Point3d
        Dim T1O13 As Point3d
        Dim TE2 As Point3d
        Dim TE3 As Point3d
        Dim TE4 As Point3d
        Dim TE5 As Point3d
        Dim TO13 As Point3d
        Dim TO14 As Point3d
        Dim TE6 As Point3d
        Dim TE7 As Point3d
        Dim TE8 As Point3d
        Dim TO15 As Point3d
        Dim TO16 As Point3d
        Dim TO17 As Point3d
        Dim TE9 As Point3d
        Dim TE10 As Point3d
        Dim TE11 As Point3d
        Dim TE12 As Point3d
        Dim TGU1 As Point3d
        Dim TGU3 As Point3d

        ' All changes (block definition, reg app, reference) are committed together, so a failure
        ' anywhere before Commit leaves the drawing unchanged.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord

            ' The block name encodes layer name and sizes, e.g. imeLejera "K" with "110/75" gives
            ' "ISSOb451_REALK11075". An existing definition is reused as is, so its geometry
            ' reflects the kf values from when it was first drawn.
            If acBlkTbl.Has("ISSOb451_REAL" & imeLejera & strNazivBloka) = False Then

                'Upgrade the block table for write  
                acBlkTbl.UpgradeOpen()

                ' Add the new block table record.
                ' For symbol table blocks, the name is a required property of the table record object

                Dim linEnt1 As Line
                acBlkTblRec = New BlockTableRecord()
                acBlkTblRec.Name = "ISSOb451_REAL" & imeLejera & strNazivBloka
                ' Prevents users from exploding the inserted references into loose lines.
                acBlkTblRec.Explodable = False

                ' Add the new block to the block table.
                acBlkTbl.Add(acBlkTblRec)
                ' The record must be added to the table and to the transaction before entities are
                ' appended to it, or the new objects are not tracked and saved.
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                ' Fixed allowance multiplied by kds (and kf2) for the branch socket's connection
                ' zone, per the note below.
                Const kz As Double = 0.4

                'TOCKE
                ' kz=0.4 predpostavljena površina za priklop

                Dim t0 As Point3d = PolarPoint(tockaPesto, 0.0, kf3)

                ' Worked example for 110/75: t0 = (1.75, 0), TGU3 = (1.75, 1.6·3.4375) = (1.75,
                ' 5.5), and TGU1 = TGU3 + 1.6·2.34375 along X = (5.5, 5.5). Angle arguments are
                ' radians: 1.57079633 ≈ π/2, 0.785398164 ≈ π/4, 3.14159265 ≈ π.
                TGU3 = PolarPoint(t0, 1.57079633, 1.6 * kr)
                TGU1 = PolarPoint(TGU3, 0.0, 1.6 * kds)
                ' t1 and t2 lie on the line through TGU3 and are the endpoints where the
                ' uncoloured joining lines meet the run; their offsets grow with kf2.
                t1 = PolarPoint(TGU3, 3.14159265, 0.6627 * kds * kf2)
                t2 = PolarPoint(TGU3, 0.0, 3.2 * kds + 0.6627 * kds * kf2)
                ' tO2 is the centre of the branch end face, reached from TGU1 along π/4. This is
                ' what makes the branch leave the run at 45 degrees; the distance grows with kf2
                ' and shrinks with kfb2.
                tO2 = PolarPoint(TGU1, 0.785398164, (6.2409 - kfb2) * kds * kf2 + kz * kds)

                ' 5.49778714 ≈ 7π/4 and 2.35619449 ≈ 3π/4 are perpendicular to the branch axis.
                ' TO5 and TO7 therefore sit 2.3·kds either side of tO2, giving an end face 4.6·kds
                ' wide.
                TO5 = PolarPoint(tO2, 5.49778714, 2.3 * kds)
                TO7 = PolarPoint(TO5, 2.35619449, 4.6 * kds)

                ' 3.92699082 ≈ 5π/4 points back along the branch axis toward the run, so the
                ' socket points are stacked inward from the end face. TO9 steps back by
                ' kz·kds·kf2, TO11 narrows by 0.3·kds, and TO13 goes 2·kds·kf2 further.
                TO9 = PolarPoint(TO5, 3.92699082, kz * kds * kf2)
                TO11 = PolarPoint(TO9, 2.35619449, 0.3 * kds)
                TO13 = PolarPoint(TO11, 3.92699082, 2.0 * kds * kf2)
                T1O13 = PolarPoint(TO13, 3.14159265, 0.5657 * kds)

                ' Mirror of the TO9/TO11/TO13 chain on the TO7 side. TO14 closes it with a
                ' vertical step where T1O13 uses a horizontal one.
                TO8 = PolarPoint(TO7, 3.92699082, kz * kds * kf2)
                TO10 = PolarPoint(TO8, 5.49778714, 0.3 * kds)
                TO12 = PolarPoint(TO10, 3.92699082, 2.0 * kds * kf2)
                TO14 = PolarPoint(TO12, 4.71238898, 0.5657 * kds)

                ' Colour index 50 is used for the socket outlines. The five joining lines below
                ' have no ColorIndex, so they keep the colour SetDatabaseDefaults gives them.
                linEnt1 = New Line(TO5, TO7)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO5, TO9)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO7, TO8)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO9, TO8)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO11, TO13)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO10, TO12)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO13, T1O13)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO12, TO14)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO13, TO12)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(T1O13, TO14)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                ' Joins the branch socket to the run ends. t2 and t1 are shared with the lower and
                ' upper connections drawn later, so moving them changes both.
                linEnt1 = New Line(T1O13, t2)
                linEnt1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO14, t1)
                linEnt1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                ' gornji del vektor
                TO1 = PolarPoint(t0, 3.14159265, 0.6627 * kds * kf2 + (4.4 - kfb1) * kr * kf1 + 0.4 * kr)
                ' TE6 and TE8 are 1.6·kr below and above TO1, forming the 3.2·kr end face of the
                ' left socket.
                TE6 = PolarPoint(TO1, 4.71238898, 1.6 * kr)
                TE8 = PolarPoint(TE6, 1.57079633, 3.2 * kr)

                linEnt1 = New Line(TE6, TE8)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                ' From here the left socket outline is built by alternating step-and-draw: each
                ' new point is derived from the previous one and immediately joined to it.
                TO15 = PolarPoint(TE6, 5.49778714, 0.5657 * kr)

                linEnt1 = New Line(TE6, TO15)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)


                TE9 = PolarPoint(TO15, 0.0, 2.0 * kr * kf1)

                linEnt1 = New Line(TO15, TE9)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)


                TO17 = PolarPoint(TE9, 4.71238898, 0.3 * kr)

                linEnt1 = New Line(TE9, TO17)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                ' TE3 and TE2 are the inner corners of the left socket; the line between them
                ' closes its inner face.
                TE3 = PolarPoint(TO17, 0.0, 0.4 * kr * kf1)

                linEnt1 = New Line(TO17, TE3)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                TO16 = PolarPoint(TE8, 0.78539816, 0.5657 * kr)

                linEnt1 = New Line(TE8, TO16)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                TE12 = PolarPoint(TO16, 0.0, 2.0 * kr * kf1)

                linEnt1 = New Line(TO16, TE12)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)


                TE11 = PolarPoint(TE12, 1.57079633, 0.3 * kr)

                linEnt1 = New Line(TE12, TE11)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                TE2 = PolarPoint(TE11, 0.0, 0.4 * kr * kf1)

                linEnt1 = New Line(TE11, TE2)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO17, TE11)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TO15, TO16)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TE3, TE2)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                ' TE4 and TE5 sit 0.7·kr inside the left socket's inner corners and serve as
                ' endpoints of the uncoloured body lines toward t1 and tU4.
                TE4 = PolarPoint(TE2, 4.71238898, 0.7 * kr)
                TE5 = PolarPoint(TE3, 1.57079633, 0.7 * kr)

                ' donji vektor

                t3 = PolarPoint(t0, 0.0, 3.8627 * kds + (4.4 - kfb1) * kr * kf1 + 0.4 * kr)

                ' tU1 and tU2 form the right socket's end face, 2.3·kr below and above t3. That
                ' face is 4.6·kr wide, wider than the left end's 3.2·kr.
                tU1 = PolarPoint(t3, 4.71238898, 2.3 * kr)
                tU2 = PolarPoint(tU1, 1.57079633, 4.6 * kr)

                linEnt1 = New Line(tU1, tU2)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                ' The right socket outline mirrors the left one, stepping left (π) into the body
                ' instead of right.
                tU3 = PolarPoint(tU1, 3.14159265, 0.4 * kr * kf1)

                linEnt1 = New Line(tU1, tU3)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                TE10 = PolarPoint(tU3, 1.57079633, 0.3 * kr)

                linEnt1 = New Line(tU3, TE10)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                tE1 = PolarPoint(TE10, 3.14159265, 2.0 * kr * kf1)

                linEnt1 = New Line(TE10, tE1)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                tU4 = PolarPoint(tE1, 2.35619449, 0.5657 * kr)

                linEnt1 = New Line(tE1, tU4)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                tU5 = PolarPoint(tU2, 3.14159265, 0.4 * kr * kf1)

                linEnt1 = New Line(tU2, tU5)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)


                TE7 = PolarPoint(tU5, 4.71238898, 0.3 * kr)

                ' Closes the right socket's outer collar between tU5 and tU3.
                linEnt1 = New Line(tU5, tU3)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                tU6 = PolarPoint(TE7, 3.14159265, 2.0 * kr * kf1)

                linEnt1 = New Line(TE7, tU6)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)


                tO6 = PolarPoint(tU6, 3.92699082, 0.5657 * kr)

                linEnt1 = New Line(tU6, tO6)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)


                linEnt1 = New Line(tE1, tU6)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(tU4, tO6)
                linEnt1.SetDatabaseDefaults(acCurDb)
                linEnt1.ColorIndex = 50
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                ' Body lines: tO6 to t2 and t1 to TE4 connect the run ends to the branch. TE5 to
                ' tU4 is the straight side of the run opposite the branch.
                linEnt1 = New Line(tO6, t2)
                linEnt1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(t1, TE4)
                linEnt1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                linEnt1 = New Line(TE5, tU4)
                linEnt1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(linEnt1)
                acTrans.AddNewlyCreatedDBObject(linEnt1, True)

                'Create a new block reference and set its properties
                Dim blkRecId1 As ObjectId
                Dim blkRef As BlockReference
                Dim rezultat As String
                Dim strRe() As String
                Dim arr As TypedValue()
                Dim rb As ResultBuffer

                ' Reads the id back through the table by name; the record was just added in this
                ' transaction.
                blkRecId1 = acBlkTbl(acBlkTblRec.Name)
                ' The reference uses centralnaTocka from before the transaction; rotation and
                ' layer are set after XData.
                blkRef = New BlockReference(centralnaTocka, blkRecId1)

                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                ' Registers the "ISSObjekt" application name once per drawing so that XData can be
                ' attached.
                If acRegAppTbl.Has("ISSObjekt") = False Then
                    'Upgrade the reg app table for write  
                    acRegAppTbl.UpgradeOpen()
                    Dim acRegAppTblRec As RegAppTableRecord
                    acRegAppTblRec = New RegAppTableRecord
                    acRegAppTblRec.Name = "ISSObjekt"
                    acRegAppTbl.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                End If

                ' The DN label written to XData defaults to strdn. For materials "SML" and "As"
                ' some sizes are relabelled: "110/75" with "As" becomes "100/70", stored as "DN
                ' 100/70". Each strdn appears at most once per material, so at most one If fires;
                ' unlisted combinations keep strdn.
                Dim DN1 As String = strdn

                If strdn = "75/75" And Mat_kan = "SML" Then DN1 = "80/80"
                If strdn = "110/110" And Mat_kan = "SML" Then DN1 = "100/100"
                If strdn = "160/160" And Mat_kan = "SML" Then DN1 = "150/150"
                If strdn = "75/50" And Mat_kan = "SML" Then DN1 = "80/50"
                If strdn = "110/50" And Mat_kan = "SML" Then DN1 = "100/50"
                If strdn = "110/75" And Mat_kan = "SML" Then DN1 = "100/80"
                If strdn = "125/75" And Mat_kan = "SML" Then DN1 = "125/80"
                If strdn = "125/110" And Mat_kan = "SML" Then DN1 = "125/100"
                If strdn = "160/110" And Mat_kan = "SML" Then DN1 = "150/100"
                If strdn = "160/125" And Mat_kan = "SML" Then DN1 = "150/125"
                If strdn = "200/160" And Mat_kan = "SML" Then DN1 = "200/150"

                If strdn = "50/50" And Mat_kan = "As" Then DN1 = "56/56"
                If strdn = "75/75" And Mat_kan = "As" Then DN1 = "70/70"
                If strdn = "110/110" And Mat_kan = "As" Then DN1 = "100/100"
                If strdn = "160/160" And Mat_kan = "As" Then DN1 = "150/150"
                If strdn = "50/32" And Mat_kan = "As" Then DN1 = "56/32"
                If strdn = "75/50" And Mat_kan = "As" Then DN1 = "70/56"
                If strdn = "110/50" And Mat_kan = "As" Then DN1 = "100/56"
                If strdn = "110/75" And Mat_kan = "As" Then DN1 = "100/70"
                If strdn = "125/75" And Mat_kan = "As" Then DN1 = "125/70"
                If strdn = "125/110" And Mat_kan = "As" Then DN1 = "125/100"
                If strdn = "160/110" And Mat_kan = "As" Then DN1 = "150/100"
                If strdn = "160/125" And Mat_kan = "As" Then DN1 = "150/125"
                If strdn = "200/160" And Mat_kan = "As" Then DN1 = "200/150"

                ' The calculation result is a "/"-separated string whose first field is used as
                ' the XData application name and whose next six fields are stored as text.
                rezultat = ISSdllv17.racunanje_REVbranche45_S(kds, kf2, kr, kf1, kf3, kf4, kfb1)

                ' Mid is 1-based, so this looks at the second character of kf2's text. For kf2 =
                ' 1.5 under a comma culture, "1,5" makes all dots in the result commas, and the
                ' reverse holds for a dot culture. When kf2 is whole (e.g. "1") or has two integer
                ' digits, neither branch runs and the result keeps its separators.
                If Mid(kf2.ToString, 2, 1) = "." Then
                    rezultat = rezultat.Replace(",", ".")
                End If
                If Mid(kf2.ToString, 2, 1) = "," Then
                    rezultat = rezultat.Replace(".", ",")
                End If

                ' strRe must have at least seven fields (0 to 6); fewer makes the indexing below
                ' throw, which aborts the transaction.
                strRe = rezultat.Split("/")

                ' Upper bound 15 gives 16 slots, indices 0 to 15, all filled below.
                arr = New TypedValue(15) {}

                arr.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, strRe(0)), 0)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe(1)), 1)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe(2)), 2)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe(3)), 3)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe(4)), 4)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe(5)), 5)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe(6)), 6)
                ' Entries 7 to 15 are fixed per call: size label, the three shared Tip_kan,
                ' Mat_kan and Pro_kan values, then constant markers.
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & DN1), 7)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R45"), 11)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb451_"), 12)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                arr.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                rb = New ResultBuffer(arr)

                ' XData is attached before the reference is appended to model space. The same 16
                ' values are built in the reuse branch, so any change to this layout must be made
                ' in both places.
                blkRef.XData = rb
                ' Forces the insertion point onto Z = 0 even if centralna_tocka carries an
                ' elevation.
                blkRef.Position = New Point3d(blkRef.Position.X, blkRef.Position.Y, 0)

                ' Set the default properties for the new entity
                blkRef.SetDatabaseDefaults(acCurDb)
                ' The layer is taken from strLejer, not from imeLejera.
                blkRef.Layer = strLejer

                ' Get the model space block table record
                Dim acBlkTblRecModelSpace As BlockTableRecord
                acBlkTblRecModelSpace = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Add the new entity
                acBlkTblRecModelSpace.Origin = tockaPesto
                acBlkTblRecModelSpace.AppendEntity(blkRef)

                ' Rotation is applied about the insertion point, so the whole fitting turns around
                ' centralnaTocka.
                blkRef.Rotation = dbRot

                ' Add the new entity to the block table record and the transaction
                acTrans.AddNewlyCreatedDBObject(blkRef, True)
                ' Dispose of the reg app table
                acRegAppTbl.Dispose()

                ' Save changes
                acTrans.Commit()
                ' Dispose of the transaction
                acTrans.Dispose()
            Else
                ' Block table record already exists
                ' Add an instance of the block to the current drawing

                Dim blkRecId As ObjectId
                ' Reuse path: no geometry is drawn, only a new reference to the existing
                ' definition. Its XData is still recomputed from the current kf, kr and kds
                ' values, so it can differ from the geometry stored in the block.
                blkRecId = acBlkTbl.Item("ISSOb451_REAL" & imeLejera & strNazivBloka)
                Dim acBlkRef As BlockReference
                acBlkRef = New BlockReference(centralnaTocka, blkRecId)
                Dim arr2 As TypedValue()
                Dim rb2 As ResultBuffer

                Dim acRegAppTbl As RegAppTable
                acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                If acRegAppTbl.Has("ISSObjekt") = False Then
                    'Upgrade the reg app table for write  
                    acRegAppTbl.UpgradeOpen()
                    Dim acRegAppTblRec As RegAppTableRecord
                    acRegAppTblRec = New RegAppTableRecord
                    acRegAppTblRec.Name = "ISSObjekt"
                    acRegAppTbl.Add(acRegAppTblRec)
                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                End If

                ' Same size-relabelling table as DN1; the two tables must be kept identical.
                Dim DN2 As String = strdn

                If strdn = "75/75" And Mat_kan = "SML" Then DN2 = "80/80"
                If strdn = "110/110" And Mat_kan = "SML" Then DN2 = "100/100"
                If strdn = "160/160" And Mat_kan = "SML" Then DN2 = "150/150"
                If strdn = "75/50" And Mat_kan = "SML" Then DN2 = "80/50"
                If strdn = "110/50" And Mat_kan = "SML" Then DN2 = "100/50"
                If strdn = "110/75" And Mat_kan = "SML" Then DN2 = "100/80"
                If strdn = "125/75" And Mat_kan = "SML" Then DN2 = "125/80"
                If strdn = "125/110" And Mat_kan = "SML" Then DN2 = "125/100"
                If strdn = "160/110" And Mat_kan = "SML" Then DN2 = "150/100"
                If strdn = "160/125" And Mat_kan = "SML" Then DN2 = "150/125"
                If strdn = "200/160" And Mat_kan = "SML" Then DN2 = "200/150"

                If strdn = "50/50" And Mat_kan = "As" Then DN2 = "56/56"
                If strdn = "75/75" And Mat_kan = "As" Then DN2 = "70/70"
                If strdn = "110/110" And Mat_kan = "As" Then DN2 = "100/100"
                If strdn = "160/160" And Mat_kan = "As" Then DN2 = "150/150"
                If strdn = "50/32" And Mat_kan = "As" Then DN2 = "56/32"
                If strdn = "75/50" And Mat_kan = "As" Then DN2 = "70/56"
                If strdn = "110/50" And Mat_kan = "As" Then DN2 = "100/56"
                If strdn = "110/75" And Mat_kan = "As" Then DN2 = "100/70"
                If strdn = "125/75" And Mat_kan = "As" Then DN2 = "125/70"
                If strdn = "125/110" And Mat_kan = "As" Then DN2 = "125/100"
                If strdn = "160/110" And Mat_kan = "As" Then DN2 = "150/100"
                If strdn = "160/125" And Mat_kan = "As" Then DN2 = "150/125"
                If strdn = "200/160" And Mat_kan = "As" Then DN2 = "200/150"

                ' Same calculation and separator handling as the first branch, with the same
                ' requirement of at least seven "/"-separated fields.
                Dim rezultat2 As String = ISSdllv17.racunanje_REVbranche45_S(kds, kf2, kr, kf1, kf3, kf4, kfb1)

                If Mid(kf2.ToString, 2, 1) = "." Then
                    rezultat2 = rezultat2.Replace(",", ".")
                End If


                If Mid(kf2.ToString, 2, 1) = "," Then
                    rezultat2 = rezultat2.Replace(".", ",")
                End If

                Dim strRe2() As String = rezultat2.Split("/")

                arr2 = New TypedValue(15) {}

                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, strRe2(0)), 0)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe2(1)), 1)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe2(2)), 2)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe2(3)), 3)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe2(4)), 4)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe2(5)), 5)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strRe2(6)), 6)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "DN " & DN2), 7)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R45"), 11)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOb451_"), 12)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                arr2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                rb2 = New ResultBuffer(arr2)

                acBlkRef.XData = rb2
                ' As in the first branch, the insertion Z is flattened to 0 and the layer comes
                ' from strLejer.
                acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                ' Set the default properties for the new entity
                acBlkRef.SetDatabaseDefaults(acCurDb)
                acBlkRef.Layer = strLejer

                ' Get the model space block table record
                Dim acBlkTblRecModelSpace As BlockTableRecord
                acBlkTblRecModelSpace = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                acBlkTblRecModelSpace.AppendEntity(acBlkRef)

                ' Rotation from dbRot is set after the reference is appended, before it is
                ' registered with the transaction and committed.
                acBlkRef.Rotation = dbRot

                ' Add the new entity to the block table record and the transaction
                acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                ' Dispose of the reg app table
                acRegAppTbl.Dispose()

                ' Save changes
                acTrans.Commit()
                ' Dispose of the transaction
                acTrans.Dispose()
            End If
        End Using

    End Sub

End Module
