' Builds a named block of line geometry whose size follows two integer pipe sizes, lets the user
' drag a reference to it into place, and writes that reference to model space only when the drag
' ends with acceptance. The block definition is built once per name and reused on later calls. The
' method reads the module-level kf1, kf2, kfb1, kfb2, Tip_kan, Mat_kan and Pro_kan values and
' writes kf3, kf4 and identifikator. Before the drag, identifikator is reset to 0; only a value of
' 1 after the drag leads to insertion. On acceptance, a string returned by
' ISSdllv17.racunanje_REVbranche45_S is split and stored with size and material labels as extended
' data on the reference.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports AcColor = Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.PlottingServices

Partial Public Module Module1

    ''' <summary>
    ''' strdn must hold at least one "/" (for example "110/75"). decDNveci and decDNmanji choose the
    ''' kf3/kf4 constants and set every length scale. dbRot becomes the starting rotation of the
    ''' reference in radians. imeLejera goes into the block name, so each value gets its own
    ''' definition.
    ''' </summary>
    Public Sub ReverseBranche45(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)

        Dim BlockName As String
        Dim acDoc As Document = acApp.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim acBlkTbl As BlockTable
        Dim acBlkTblRec As BlockTableRecord
        Dim acLin As Line
        Dim pointT As Point3d
        Dim pointA As Point3d
        Dim pointB As Point3d
        Dim pointC As Point3d
        Dim pointD As Point3d
        Dim pointE As Point3d
        Dim pointF As Point3d
        Dim pointG As Point3d
        Dim pointH As Point3d
        Dim pointI As Point3d
        Dim pointJ As Point3d
        Dim pointK As Point3d
        Dim pointL As Point3d
        Dim pointM As Point3d
        Dim pointN As Point3d
        Dim pointO As Point3d
        Dim pointP As Point3d
        Dim pointR As Point3d
        Dim pointS As Point3d
        Dim pointU As Point3d
        Dim pointV As Point3d
        Dim pointZ As Point3d
        Dim pointA1 As Point3d
        Dim pointB1 As Point3d
        Dim pointC1 As Point3d
        Dim pointD1 As Point3d
        Dim pointE1 As Point3d
        Dim pointF1 As Point3d
        Dim pointG1 As Point3d
        Dim pointH1 As Point3d
        Dim pointI1 As Point3d
        Dim pointJ1 As Point3d
        Dim pointK1 As Point3d
        Dim pointL1 As Point3d
        Dim pointM1 As Point3d
        Dim pointN1 As Point3d

        Dim d As String()

        ' With no "/" in strdn, d has one element and d(1) below throws IndexOutOfRangeException
        ' before anything is drawn.
        d = strdn.Split("/")
        ' The slash is dropped to build the name suffix: "110/75" gives "11075", and "50/32" gives
        ' "5032".
        Dim strDNspojeno As String = d(0) + d(1)

        ' Both shared values are reset first, so a size pair not matched below leaves kf3 and kf4
        ' at 0 instead of keeping values from an earlier call.
        kf3 = 0
        kf4 = 0


        ' Pairs of equal sizes set only kf4, which leaves kf3 at 0. For these pairs the base point
        ' below is not shifted.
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

        ' Pairs of different sizes set both values. kf3 shifts the base point along X, and kf4 is
        ' only passed on to the calculation call. The pairs are exclusive, so at most one block
        ' matches.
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
            kf3 = 2
        End If

        If decDNveci = 250 And decDNmanji = 200 Then
            kf4 = 43.581
            kf3 = 2.5
        End If


        Dim konstN As Double
        Dim konstM As Double
        Dim faktor As Double


        ' Integer "/" gives a Double here. For 110/75, konstN = 110/32 = 3.4375 and faktor = 75/32
        ' = 2.34375. For 32/32, both are 1, so a 32/32 fitting is drawn at the base lengths.
        konstN = decDNveci / 32
        konstM = decDNveci / decDNmanji
        faktor = decDNmanji / 32

        ' The origin serves as the base point of the new definition and as the start position of
        ' every reference. The drag moves the reference away from it.
        pointT = New Point3d(0, 0, 0)

        ' Uncommitted work is aborted when the transaction is disposed. A cancelled drag therefore
        ' leaves no new block definition, regapp record or reference in the drawing.
        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction

            acBlkTbl = myT.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            ' The geometry is built only when no definition with this exact name exists. Otherwise
            ' the Else branch reuses the stored definition, and changes to kf1, kf2, kfb1 or kfb2
            ' no longer affect it.
            If acBlkTbl.Has("ISSOb451_REAL" + imeLejera + strDNspojeno) = False Then

                ' The table was opened for read and must be upgraded before Add can take the new
                ' record.
                acBlkTbl.UpgradeOpen()
                acBlkTblRec = New BlockTableRecord
                acBlkTblRec.Name = "ISSOb451_REAL" + imeLejera + strDNspojeno

                ' pointBaza sits kf3 units right of the origin. For 110/75 it lands at (1.75, 0,
                ' 0); for equal sizes it stays at the origin.
                Dim pointBaza As Point3d = PolarPoint(pointT, 0, kf3)
                ' The angles are multiples of π/4 written as decimals: 0.785398164 = π/4,
                ' 1.57079633 = π/2, 2.35619449 = 3π/4, 3.14159265 = π, 3.92699082 = 5π/4,
                ' 4.71238898 = 3π/2, 5.49778714 = 7π/4. pointOs is 1.6·konstN above the base, the
                ' same height as pointO in the group on the left.
                Dim pointOs As Point3d = PolarPoint(pointBaza, 1.57079633, 1.6 * konstN)

                ' The group around pointOs scales with faktor (the second size). The two side
                ' groups further down scale with konstN (the first size).
                pointA = PolarPoint(pointOs, 0, 1.6 * faktor)
                pointB = PolarPoint(pointOs, 3.14159265, 0.6627 * faktor * kf2)
                pointC = PolarPoint(pointOs, 0, 3.2 * faktor + 0.6627 * faktor * kf2)
                ' pointD is found in two steps: out along π/4 by a length that depends on kfb2 and
                ' kf2, then back along 7π/4 by 2.3·faktor. The 4.6·faktor step along 3π/4 to
                ' pointE then makes D and E symmetric about the first step's end point.
                pointD = PolarPoint(PolarPoint(pointA, 0.785398164, (6.2409 - kfb2) * faktor * kf2 + 0.4 * faktor), 5.49778714, 2.3 * faktor)
                pointE = PolarPoint(pointD, 2.35619449, 4.6 * faktor)
                pointF = PolarPoint(pointD, 3.92699082, 0.4 * faktor * kf2)
                pointG = PolarPoint(pointF, 2.35619449, 0.3 * faktor)
                pointH = PolarPoint(pointG, 3.92699082, 2 * faktor * kf2)
                pointI = PolarPoint(pointH, 3.14159265, 0.5657 * faktor)
                pointJ = PolarPoint(pointE, 3.92699082, 0.4 * faktor * kf2)
                pointK = PolarPoint(pointJ, 5.49778714, 0.3 * faktor)
                pointL = PolarPoint(pointK, 3.92699082, 2 * faktor * kf2)
                pointM = PolarPoint(pointL, 4.71238898, 0.5657 * faktor)

                ' Outline lines get color index 50. The few joining lines further down keep the
                ' database default color from SetDatabaseDefaults.
                acLin = New Line(pointD, pointE)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointD, pointF)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointE, pointJ)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointF, pointJ)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointG, pointH)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointK, pointL)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointH, pointI)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointL, pointM)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointH, pointL)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointI, pointM)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointI, pointC)
                acLin.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointM, pointB)
                acLin.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLin)

                ' The left group starts at pointN: left of pointBaza by a sum of faktor, konstN,
                ' kf1, kf2 and kfb1 terms, then 1.6·konstN below it. pointO lies 3.2·konstN above
                ' N, so the N–O edge is centred on the base line.
                pointN = PolarPoint(PolarPoint(pointBaza, 3.14159265, 0.6627 * faktor * kf2 + (4.4 - kfb1) * konstN * kf1 + 0.4 * konstN), 4.71238898, 1.6 * konstN)
                pointO = PolarPoint(pointN, 1.57079633, 3.2 * konstN)

                acLin = New Line(pointN, pointO)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                ' P and V are diagonal steps of 0.5657·konstN from the two ends of N–O, going
                ' down-right and up-right. The groove edges R–S and Z–A1 are 0.3·konstN steps
                ' toward the centre line.
                pointP = PolarPoint(pointN, 5.49778714, 0.5657 * konstN)

                acLin = New Line(pointN, pointP)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointR = PolarPoint(pointP, 0, 2 * konstN * kf1)

                acLin = New Line(pointP, pointR)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointS = PolarPoint(pointR, 4.71238898, 0.3 * konstN)

                acLin = New Line(pointR, pointS)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointU = PolarPoint(pointS, 0, 0.4 * konstN * kf1)

                acLin = New Line(pointS, pointU)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointV = PolarPoint(pointO, 0.78539816, 0.5657 * konstN)

                acLin = New Line(pointO, pointV)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointZ = PolarPoint(pointV, 0, 2 * konstN * kf1)

                acLin = New Line(pointV, pointZ)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointA1 = PolarPoint(pointZ, 1.57079633, 0.3 * konstN)

                acLin = New Line(pointZ, pointA1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointB1 = PolarPoint(pointA1, 0, 0.4 * konstN * kf1)

                acLin = New Line(pointA1, pointB1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                ' S–A1 and P–V close the vertical edges of the left group; U–B1 forms its right
                ' end.
                acLin = New Line(pointS, pointA1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointP, pointV)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointU, pointB1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                ' C1 and D1 lie 0.7·konstN inward from B1 and U. They serve only as end points of
                ' the joining lines drawn near the end.
                pointC1 = PolarPoint(pointB1, 4.71238898, 0.7 * konstN)
                pointD1 = PolarPoint(pointU, 1.57079633, 0.7 * konstN)

                ' 3.8627 equals 3.2 + 0.6627. With kf2 = 1, this start offset matches pointC's
                ' offset from pointOs (3.2·faktor + 0.6627·faktor·kf2), before the konstN and kf1
                ' terms are added.
                pointE1 = PolarPoint(PolarPoint(pointBaza, 0, 3.8627000000000002 * faktor + (4.4 - kfb1) * konstN * kf1 + 0.4 * konstN), 4.71238898, 2.3 * konstN)
                ' E1 is 2.3·konstN below the base line and F1 the same distance above it, so the
                ' 4.6·konstN edge is centred on the base line, like N–O on the left.
                pointF1 = PolarPoint(pointE1, 1.57079633, 4.6 * konstN)

                acLin = New Line(pointE1, pointF1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointG1 = PolarPoint(pointE1, 3.14159265, 0.4 * konstN * kf1)

                acLin = New Line(pointE1, pointG1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointH1 = PolarPoint(pointG1, 1.57079633, 0.3 * konstN)

                acLin = New Line(pointG1, pointH1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointI1 = PolarPoint(pointH1, 3.14159265, 2 * konstN * kf1)

                acLin = New Line(pointH1, pointI1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointJ1 = PolarPoint(pointI1, 2.35619449, 0.5657 * konstN)

                acLin = New Line(pointI1, pointJ1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointK1 = PolarPoint(pointF1, 3.14159265, 0.4 * konstN * kf1)

                acLin = New Line(pointF1, pointK1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                ' L1 is placed 0.3·konstN below K1, but the line drawn from K1 goes to G1. L1 is
                ' used only as the start of the L1–M1 edge.
                pointL1 = PolarPoint(pointK1, 4.71238898, 0.3 * konstN)

                acLin = New Line(pointK1, pointG1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointM1 = PolarPoint(pointL1, 3.14159265, 2 * konstN * kf1)

                acLin = New Line(pointL1, pointM1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                pointN1 = PolarPoint(pointM1, 3.92699082, 0.5657 * konstN)

                acLin = New Line(pointM1, pointN1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointI1, pointM1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointJ1, pointN1)
                acLin.SetDatabaseDefaults(acCurDb)
                acLin.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLin)

                ' These three lines have no color index. They join the right group to C, B to the
                ' left group's C1, and D1 to the right group's J1.
                acLin = New Line(pointN1, pointC)
                acLin.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointB, pointC1)
                acLin.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLin)

                acLin = New Line(pointD1, pointJ1)
                acLin.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLin)

                ' The definition is marked non-explodable before it is stored, so references to it
                ' cannot be exploded.
                acBlkTblRec.Explodable = False
                ' The record must be in the block table before the transaction registers it. The
                ' name lookup on the next line resolves only after Add.
                acBlkTbl.Add(acBlkTblRec)
                myT.AddNewlyCreatedDBObject(acBlkTblRec, True)

                Dim blkDefId As ObjectId = acBlkTbl(acBlkTblRec.Name)

                ' A new reference to the fresh definition is created at the origin. It is not yet
                ' in any space; only the drag displays it.
                Dim acblkRef As New BlockReference(pointT, blkDefId)
                ' identifikator is reset before the drag, because the test after Drag treats only
                ' the value 1 as acceptance. A value left from an earlier call would otherwise
                ' count.
                identifikator = 0

                ' BlockReference.Rotation is in radians, so dbRot is applied unchanged as the
                ' starting angle of the drag.
                acblkRef.Rotation = dbRot

                Dim ent As New insertBlock(acblkRef)

                ' Editor.Drag runs the insertBlock jig. When Drag returns, the reference's
                ' position and rotation hold whatever the jig set.
                acDoc.Editor.Drag(ent)

                ' This branch handles acceptance. It registers the application name, labels the
                ' reference with extended data and adds it to model space.
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable
                    ' Extended data can only be attached under a registered application name. The
                    ' record "ISSObjekt" is created once, if missing, in the same transaction as
                    ' the reference.
                    acRegAppTbl = myT.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        myT.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If

                    Dim BrojPloca() As String
                    Dim strDNBR As String

                    ' strDNBR is the size label written into the extended data. It starts as strdn
                    ' and is replaced only for the listed pairs of the "SML" and "As" materials.
                    strDNBR = strdn
                    ' The tests compare whole strings for exact equality. For 110/75, "SML" gives
                    ' "100/80", "As" gives "100/70", and any other material keeps "110/75". Pairs
                    ' not listed keep strdn.
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        strDNBR = "80/80"
                    End If


                    If strdn = "110/110" And Mat_kan = "SML" Then
                        strDNBR = "100/100"
                    End If

                    If strdn = "160/160" And Mat_kan = "SML" Then
                        strDNBR = "150/150"
                    End If

                    If strdn = "75/50" And Mat_kan = "SML" Then
                        strDNBR = "80/50"
                    End If

                    If strdn = "110/50" And Mat_kan = "SML" Then
                        strDNBR = "100/50"
                    End If

                    If strdn = "110/75" And Mat_kan = "SML" Then
                        strDNBR = "100/80"
                    End If


                    If strdn = "125/75" And Mat_kan = "SML" Then
                        strDNBR = "125/80"
                    End If

                    If strdn = "125/110" And Mat_kan = "SML" Then
                        strDNBR = "125/100"
                    End If

                    If strdn = "160/110" And Mat_kan = "SML" Then
                        strDNBR = "150/100"
                    End If


                    If strdn = "160/125" And Mat_kan = "SML" Then
                        strDNBR = "150/125"
                    End If

                    If strdn = "200/160" And Mat_kan = "SML" Then
                        strDNBR = "200/150"
                    End If

                    'DN kod koeficienta
                    If strdn = "50/50" And Mat_kan = "As" Then
                        strDNBR = "56/56"
                    End If

                    If strdn = "75/75" And Mat_kan = "As" Then
                        strDNBR = "70/70"
                    End If

                    If strdn = "110/110" And Mat_kan = "As" Then
                        strDNBR = "100/100"
                    End If

                    If strdn = "160/160" And Mat_kan = "As" Then
                        strDNBR = "150/150"
                    End If

                    If strdn = "50/32" And Mat_kan = "As" Then
                        strDNBR = "56/32"
                    End If

                    If strdn = "75/50" And Mat_kan = "As" Then
                        strDNBR = "70/56"
                    End If

                    If strdn = "110/50" And Mat_kan = "As" Then
                        strDNBR = "100/56"
                    End If

                    If strdn = "110/75" And Mat_kan = "As" Then
                        strDNBR = "100/70"
                    End If

                    If strdn = "125/75" And Mat_kan = "As" Then
                        strDNBR = "125/70"
                    End If

                    If strdn = "125/110" And Mat_kan = "As" Then
                        strDNBR = "125/100"
                    End If

                    If strdn = "160/110" And Mat_kan = "As" Then
                        strDNBR = "150/100"
                    End If


                    If strdn = "160/125" And Mat_kan = "As" Then
                        strDNBR = "150/125"
                    End If

                    If strdn = "200/160" And Mat_kan = "As" Then
                        strDNBR = "200/150"
                    End If

                    ' All seven scale and correction values go to the external calculation. Its
                    ' string result must hold at least seven "/"-separated fields, or the
                    ' BrojPloca(6) read below throws.
                    Dim stra As String = ISSdllv17.racunanje_REVbranche45_S(faktor, kf2, konstN, kf1, kf3, kf4, kfb1)
                    ' The separator is matched to how kf2 formats under the current culture. If
                    ' kf2 prints as "1.5", commas become dots; if as "1,5", dots become commas.
                    ' When the second character is a digit (for example kf2 = 10) or missing (kf2
                    ' = 1), the string is left as returned.
                    If Mid(kf2.ToString, 2, 1) = "." Then

                        stra = stra.Replace(",", ".")

                    End If

                    If Mid(kf2.ToString, 2, 1) = "," Then

                        stra = stra.Replace(".", ",")

                    End If

                    ' stra is split after the separator swap. A "/" inside a returned field would
                    ' shift all later fields.
                    BrojPloca = stra.Split("/")

                    ' The array bound 15 gives 16 slots, 0 to 15, and each slot is filled once
                    ' below.
                    Dim typedValueArray1(15) As TypedValue

                    ' Code 1001 marks the application name of the extended data, so the first
                    ' field returned by the calculation is used as that name. It must be a
                    ' registered application, or setting XData fails.
                    typedValueArray1.SetValue(New TypedValue(1001, BrojPloca(0)), 0)
                    ' Code 1000 entries are plain strings. Slots 1 to 6 hold the remaining
                    ' calculated fields, and slots 7 to 15 hold the size label, the three
                    ' module-level kan values and fixed tags.
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(1)), 1)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(2)), 2)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(3)), 3)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(4)), 4)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(5)), 5)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(6)), 6)
                    typedValueArray1.SetValue(New TypedValue(1000, "DN " + strDNBR), 7)
                    typedValueArray1.SetValue(New TypedValue(1000, Tip_kan), 8)
                    typedValueArray1.SetValue(New TypedValue(1000, Mat_kan), 9)
                    typedValueArray1.SetValue(New TypedValue(1000, Pro_kan), 10)
                    typedValueArray1.SetValue(New TypedValue(1000, "R45"), 11)
                    typedValueArray1.SetValue(New TypedValue(1000, "ISSOb451_"), 12)
                    typedValueArray1.SetValue(New TypedValue(1000, "0"), 13)
                    typedValueArray1.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    typedValueArray1.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    '---------- Create a result buffer from values array:

                    Dim resbuf As New ResultBuffer(typedValueArray1)
                    ' XData is set while the reference is still outside the database. It is stored
                    ' with the reference when the reference is appended below.
                    acblkRef.XData = resbuf

                    ' Only X and Y are kept from the position the drag left, so the reference
                    ' always sits at elevation 0.
                    acblkRef.Position = New Point3d(acblkRef.Position.X, acblkRef.Position.Y, 0)

                    ' Model space is opened for write because appending an entity changes it.
                    Dim acModelSpace As BlockTableRecord = myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    acModelSpace.Origin = pointT

                    ' The reference is appended to model space first and then registered with the
                    ' transaction. Commit needs both steps for it to persist.
                    acModelSpace.AppendEntity(acblkRef)
                    myT.AddNewlyCreatedDBObject(acblkRef, True)

                    ' The commit writes the new definition, any new regapp record and the
                    ' reference together.
                    acRegAppTbl.Dispose()
                    myT.Commit()
                    myT.Dispose()

                    ' The method returns here after the commit, and leaving the Using block
                    ' disposes the transaction.
                    Exit Sub
                Else
                    ' On a cancelled drag, only the unused reference is disposed. The transaction
                    ' then ends uncommitted, which also drops the block definition added above.
                    acblkRef.Dispose()
                End If

            Else

                ' The definition already exists, so this branch skips the geometry and goes
                ' straight to the drag with the stored definition.
                BlockName = "ISSOb451_REAL" + imeLejera + strDNspojeno

                Dim blkRecId As ObjectId = acBlkTbl(BlockName)

                Dim acblkRef As New BlockReference(pointT, blkRecId)
                ' identifikator is reset before this drag too, for the same reason as in the first
                ' branch.
                identifikator = 0

                acblkRef.Rotation = dbRot

                Dim ent As New insertBlock(acblkRef)

                acDoc.Editor.Drag(ent)

                ' The accepted path repeats the first branch's regapp, label, calculation and
                ' extended data steps. It does not set model space's Origin.
                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = myT.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        myT.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                    End If

                    Dim BrojPloca() As String
                    Dim stra As String

                    ' The label table below must stay in step with the one in the first branch, or
                    ' the same fitting would get different labels depending on whether its
                    ' definition already existed.
                    Dim strDNBR As String

                    strDNBR = strdn
                    If strdn = "75/75" And Mat_kan = "SML" Then
                        strDNBR = "80/80"
                    End If


                    If strdn = "110/110" And Mat_kan = "SML" Then
                        strDNBR = "100/100"
                    End If

                    If strdn = "160/160" And Mat_kan = "SML" Then
                        strDNBR = "150/150"
                    End If

                    If strdn = "75/50" And Mat_kan = "SML" Then
                        strDNBR = "80/50"
                    End If

                    If strdn = "110/50" And Mat_kan = "SML" Then
                        strDNBR = "100/50"
                    End If

                    If strdn = "110/75" And Mat_kan = "SML" Then
                        strDNBR = "100/80"
                    End If


                    If strdn = "125/75" And Mat_kan = "SML" Then
                        strDNBR = "125/80"
                    End If

                    If strdn = "125/110" And Mat_kan = "SML" Then
                        strDNBR = "125/100"
                    End If

                    If strdn = "160/110" And Mat_kan = "SML" Then
                        strDNBR = "150/100"
                    End If


                    If strdn = "160/125" And Mat_kan = "SML" Then
                        strDNBR = "150/125"
                    End If

                    If strdn = "200/160" And Mat_kan = "SML" Then
                        strDNBR = "200/150"
                    End If
                    'DN kod koeficienta
                    If strdn = "50/50" And Mat_kan = "As" Then
                        strDNBR = "56/56"
                    End If

                    If strdn = "75/75" And Mat_kan = "As" Then
                        strDNBR = "70/70"
                    End If

                    If strdn = "110/110" And Mat_kan = "As" Then
                        strDNBR = "100/100"
                    End If

                    If strdn = "160/160" And Mat_kan = "As" Then
                        strDNBR = "150/150"
                    End If

                    If strdn = "50/32" And Mat_kan = "As" Then
                        strDNBR = "56/32"
                    End If

                    If strdn = "75/50" And Mat_kan = "As" Then
                        strDNBR = "70/56"
                    End If

                    If strdn = "110/50" And Mat_kan = "As" Then
                        strDNBR = "100/56"
                    End If

                    If strdn = "110/75" And Mat_kan = "As" Then
                        strDNBR = "100/70"
                    End If

                    If strdn = "125/75" And Mat_kan = "As" Then
                        strDNBR = "125/70"
                    End If

                    If strdn = "125/110" And Mat_kan = "As" Then
                        strDNBR = "125/100"
                    End If

                    If strdn = "160/110" And Mat_kan = "As" Then
                        strDNBR = "150/100"
                    End If


                    If strdn = "160/125" And Mat_kan = "As" Then
                        strDNBR = "150/125"
                    End If

                    If strdn = "200/160" And Mat_kan = "As" Then
                        strDNBR = "200/150"
                    End If

                    ' The call runs with the kf values current at this moment, even though the
                    ' stored geometry may have been built with earlier ones.
                    stra = ISSdllv17.racunanje_REVbranche45_S(faktor, kf2, konstN, kf1, kf3, kf4, kfb1)
                    If Mid(kf2.ToString, 2, 1) = "." Then

                        stra = stra.Replace(",", ".")

                    End If

                    If Mid(kf2.ToString, 2, 1) = "," Then

                        stra = stra.Replace(".", ",")

                    End If

                    ' As in the first branch, at least seven fields are needed for slots 0 to 6.
                    BrojPloca = stra.Split("/")


                    Dim typedValueArray1(15) As TypedValue

                    typedValueArray1.SetValue(New TypedValue(1001, BrojPloca(0)), 0)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(1)), 1)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(2)), 2)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(3)), 3)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(4)), 4)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(5)), 5)
                    typedValueArray1.SetValue(New TypedValue(1000, BrojPloca(6)), 6)
                    typedValueArray1.SetValue(New TypedValue(1000, "DN " + strDNBR), 7)
                    typedValueArray1.SetValue(New TypedValue(1000, Tip_kan), 8)
                    typedValueArray1.SetValue(New TypedValue(1000, Mat_kan), 9)
                    typedValueArray1.SetValue(New TypedValue(1000, Pro_kan), 10)
                    typedValueArray1.SetValue(New TypedValue(1000, "R45"), 11)
                    typedValueArray1.SetValue(New TypedValue(1000, "ISSOb451_"), 12)
                    typedValueArray1.SetValue(New TypedValue(1000, "0"), 13)
                    typedValueArray1.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    typedValueArray1.SetValue(New TypedValue(1000, "IssObjekt"), 15)

                    '---------- Create a result buffer from values array:

                    Dim resbuf As New ResultBuffer(typedValueArray1)
                    ' The same 16-slot layout as in the first branch is attached before the
                    ' reference enters the database.
                    acblkRef.XData = resbuf

                    ' Elevation is forced to 0 whatever Z the drag produced.
                    acblkRef.Position = New Point3d(acblkRef.Position.X, acblkRef.Position.Y, 0)

                    Dim acModelSpace As BlockTableRecord = myT.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' The reference is appended to model space and then registered with the
                    ' transaction, so it is saved on commit.
                    acModelSpace.AppendEntity(acblkRef)
                    myT.AddNewlyCreatedDBObject(acblkRef, True)

                    acRegAppTbl.Dispose()
                    ' The commit saves the reference, its extended data and any newly created
                    ' regapp record.
                    myT.Commit()
                    myT.Dispose()

                Else
                    ' On a cancelled drag, the reference never entered the database and is
                    ' disposed here. Exit Sub leaves the Using block, so the transaction is
                    ' disposed without a commit.
                    acblkRef.Dispose()
                    Exit Sub
                End If


            End If
        End Using


    End Sub

End Module
