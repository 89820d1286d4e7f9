' Places a siphon symbol in the active drawing's model space as a block reference that the user
' positions interactively. A named block definition is built once per layer-name and DN pair: a
' circle inside a square, with a bracket-shaped outline to its left joined by two connector lines.
' Either way, a rotated reference is dragged through the insertBlock jig. The module-level
' identifikator decides whether it is kept. On acceptance the ISSObjekt application is registered,
' 16 items of xdata are attached, the reference goes into model space and the single transaction
' is committed. Otherwise nothing is committed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.ComponentModel
Imports Autodesk.AutoCAD


Imports System.Windows.Forms
Imports Microsoft.VisualBasic.ApplicationServices

Imports System
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Autodesk.AutoCAD.ApplicationServices.Core
Partial Public Module Module1

#Region "Zaštita od vijetra Sifon"

    ''' <summary>
    ''' strdn becomes the DN text stored in the xdata, and dbRot is the starting rotation in
    ''' radians. decDNveci and imeLejera only form the block name, so they select which definition
    ''' is reused.
    ''' </summary>
    Sub Sifon(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, imeLejera As String)
        Dim dokument As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = dokument.Database
        ' Base drawing unit; every distance below is a multiple of it, so with 1.5625 the value 4
        ' * pomak_L is 6.25.
        Dim pomak_L As Double = 1.5625
        Dim pomak_R As Double = 1.5625
        Dim p_Start As New Point3d(0, 0, 0)

        ' Definition, registered app and reference are all created in this one transaction.
        ' Disposing it without a commit discards every one of them.
        Using tr As Transaction = db.TransactionManager.StartTransaction()

            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim Jediniciblokailinije As BlockTableRecord
            Dim linije As Line

            ' The name is the only lookup key, so an existing definition is reused unchanged
            ' whatever kf1 is now.
            If Not bt.Has("ISSOsif_REAL" & imeLejera & decDNveci.ToString) Then

                ' The block table was opened for read; it must be opened for write before a new
                ' record can be added.
                bt.UpgradeOpen()
                Jediniciblokailinije = New BlockTableRecord()
                Jediniciblokailinije.Name = "ISSOsif_REAL" & imeLejera & decDNveci.ToString
                Dim krug1 As New Circle()
                krug1.SetDatabaseDefaults(db)
                krug1.Center = p_Start
                ' Radius 3 × 1.5625 = 4.6875, centred on the block origin.
                krug1.Radius = 3 * pomak_R
                krug1.ColorIndex = 50
                Jediniciblokailinije.AppendEntity(krug1)
                ' p2, p3, p5 and p6 are the corners of a 12.5-unit square around the origin:
                ' (-6.25, ±6.25) and (6.25, ±6.25).
                Dim p1 As Point3d = PolarPoint(p_Start, 3.14159265, 4 * pomak_L)
                Dim p2 As Point3d = PolarPoint(p1, 1.57079633, 4 * pomak_L)
                Dim p3 As Point3d = PolarPoint(p1, 4.71238898, 4 * pomak_L)
                Dim p4 As Point3d = PolarPoint(p_Start, 0, 4 * pomak_L)
                Dim p5 As Point3d = PolarPoint(p4, 1.57079633, 4 * pomak_L)
                Dim p6 As Point3d = PolarPoint(p4, 4.71238898, 4 * pomak_L)
                ' p7 and p8 lie on the left side of the square at (-6.25, ±2.5), where the
                ' connector lines end.
                Dim p7 As Point3d = PolarPoint(p1, 1.57079633, 1.6 * pomak_L)
                Dim p8 As Point3d = PolarPoint(p1, 4.71238898, 1.6 * pomak_L)

                linije = New Line(p2, p3)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                linije = New Line(p5, p6)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                linije = New Line(p3, p6)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                linije = New Line(p2, p5)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                ' Offset to the left of p1, scaled by kf1. With kf1 = 1 it is 6.875 + 0.625 = 7.5,
                ' giving p9 at (-13.75, 0), p10 at (-13.75, -2.5) and p11 at (-13.75, 2.5).
                Dim p9 As Point3d = PolarPoint(p1, 3.14159265, 4.4 * pomak_L * kf1 + 0.4 * pomak_L)
                Dim p10 As Point3d = PolarPoint(p9, 4.71238898, 1.6 * pomak_L)

                Dim p11 As Point3d = PolarPoint(p10, 1.57079633, 3.2 * pomak_L)

                linije = New Line(p10, p11)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                ' 0.5657 × 1.5625 ≈ 0.884 along 315°, about 0.625 in each axis, so p12 is near
                ' (-13.125, -3.125).
                Dim p12 As Point3d = PolarPoint(p10, 5.49778714, 0.5657 * pomak_L) ' pod 45 stepeni

                linije = New Line(p10, p12)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                ' The lower outline steps right, down 0.46875, then right again. With kf1 = 1, p13
                ' is at (-10, -3.125), p14 at (-10, -3.59375) and p15 at (-9.375, -3.59375).
                Dim p13 As Point3d = PolarPoint(p12, 0, 2 * pomak_L * kf1)

                linije = New Line(p12, p13)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                Dim p14 As Point3d = PolarPoint(p13, 4.71238898, 0.3 * pomak_L)

                linije = New Line(p13, p14)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)


                Dim p15 As Point3d = PolarPoint(p14, 0, 0.4 * pomak_L * kf1)

                linije = New Line(p14, p15)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                ' The upper outline mirrors the lower one about the x axis, starting from p11 at
                ' 45°.
                Dim p16 As Point3d = PolarPoint(p11, 0.78539816, 0.5657 * pomak_L) ' pod 45 stepeni
                linije = New Line(p11, p16)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                Dim p17 As Point3d = PolarPoint(p16, 0, 2 * pomak_L * kf1)

                linije = New Line(p16, p17)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)
                Dim p18 As Point3d = PolarPoint(p17, 1.57079633, 0.3 * pomak_L)

                linije = New Line(p17, p18)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                Dim p19 As Point3d = PolarPoint(p18, 0, 0.4 * pomak_L * kf1)

                linije = New Line(p18, p19)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                ' These three lines join the lower and upper outlines at matching x positions.
                linije = New Line(p14, p18)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                linije = New Line(p12, p16)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)
                linije = New Line(p15, p19)
                linije.SetDatabaseDefaults(db)
                linije.ColorIndex = 50

                Jediniciblokailinije.AppendEntity(linije)

                ' p20 and p21 sit at y = ±2.5, level with p7 and p8, so both connectors are
                ' horizontal. Their length works out to 3.125 × kf1. They get no ColorIndex, so
                ' they keep the database default colour.
                Dim p20 As Point3d = PolarPoint(p19, 4.71238898, 0.7 * pomak_L)
                Dim p21 As Point3d = PolarPoint(p15, 1.57079633, 0.7 * pomak_L)

                linije = New Line(p20, p7)
                linije.SetDatabaseDefaults(db)
                Jediniciblokailinije.AppendEntity(linije)

                linije = New Line(p21, p8)
                linije.SetDatabaseDefaults(db)
                Jediniciblokailinije.AppendEntity(linije)

                ' References to this block cannot be exploded.
                Jediniciblokailinije.Explodable = False
                bt.Add(Jediniciblokailinije)
                tr.AddNewlyCreatedDBObject(Jediniciblokailinije, True)

                ' The reference starts at the block origin with the requested rotation; the jig is
                ' expected to move it.
                Dim btrId As ObjectId = bt(Jediniciblokailinije.Name)
                Dim bref As New BlockReference(p_Start, btrId)

                ' Reset before the drag so that a value left over from an earlier placement cannot
                ' count as acceptance here.
                identifikator = 0
                bref.Rotation = dbRot
                Dim jig As New insertBlock(bref)

                ' res is not examined; acceptance is judged only by identifikator afterwards.
                Dim res As PromptResult = dokument.Editor.Drag(jig)


                ' Only a value of exactly 1 keeps the reference.
                If identifikator = 1 Then
                    'registracija xdata ISSObjekt
                    Dim regApps As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    ' The application name must exist in the RegApp table before xdata beginning
                    ' with a 1001 group for it can be assigned; otherwise AutoCAD rejects the
                    ' xdata.
                    If Not regApps.Has("ISSObjekt") Then
                        regApps.UpgradeOpen()
                        Dim ra As New RegAppTableRecord() With {
                                    .Name = "ISSObjekt"
                                }
                        regApps.Add(ra)
                        tr.AddNewlyCreatedDBObject(ra, True)
                    End If
                    'popunjavanje xdata sifon, ISSObjekt
                    Dim strDN1 As String = strdn
                    ' The "DN 50" text is stored as "DN 56" when the material is "As"; every other
                    ' combination is stored as passed.
                    If strdn = "DN 50" And Mat_kan = "As" Then strDN1 = "DN 56"
                    Dim labela_d As Double
                    Dim labela_r As Double
                    ' Equals the p1-to-p9 offset used in the geometry. With kf1 = 1 it is 7.5, and
                    ' it is stored as "7.5;0".
                    labela_d = 4.4 * pomak_L * kf1 + 0.4 * pomak_L
                    labela_r = 0
                    ' VB bounds 0 to 15 give 16 items. The 1001 application name comes first,
                    ' followed by 15 strings in fixed slots: offsets, DN, the three module-level
                    ' kan values and constant markers.
                    Dim arrayTV(15) As TypedValue
                    arrayTV.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    arrayTV.SetValue(New TypedValue(1000, labela_d.ToString & ";" & labela_r.ToString), 1)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 2)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 3)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 4)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 5)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 6)
                    arrayTV.SetValue(New TypedValue(1000, strDN1), 7)
                    arrayTV.SetValue(New TypedValue(1000, Tip_kan), 8)
                    arrayTV.SetValue(New TypedValue(1000, Mat_kan), 9)
                    arrayTV.SetValue(New TypedValue(1000, Pro_kan), 10)
                    arrayTV.SetValue(New TypedValue(1000, "SS"), 11)
                    arrayTV.SetValue(New TypedValue(1000, "ISSOsif_"), 12)
                    arrayTV.SetValue(New TypedValue(1000, "0"), 13)
                    arrayTV.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    arrayTV.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(arrayTV)
                    bref.XData = rb

                    ' Forces Z to 0 so that any elevation picked up during the drag is dropped.
                    bref.Position = New Point3d(bref.Position.X, bref.Position.Y, 0)
                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr.Origin = p_Start


                    btr.AppendEntity(bref)
                    tr.AddNewlyCreatedDBObject(bref, True)

                    ' Commits and returns here, so the Else branch below is only reached on
                    ' rejection.
                    regApps.Dispose()
                    tr.Commit()
                    tr.Dispose()
                    Exit Sub
                    '-------------------------------------------------------------
                Else
                    ' The transaction is left uncommitted, so the block definition created above
                    ' is also discarded when Using disposes it.
                    bref.Dispose()
                End If
            Else
                ' The definition already exists, so only the reference is built. The geometry
                ' keeps whatever kf1 was when the definition was first made.
                Dim strDN1 As String

                Dim str1 As String = "ISSOsif_REAL" & imeLejera & decDNveci.ToString
                Dim btrId As ObjectId = bt(str1)
                Dim brefstep As New BlockReference(p_Start, btrId)

                identifikator = 0
                brefstep.Rotation = dbRot
                Dim jig As New insertBlock(brefstep)


                ' Same drag-and-accept protocol as in the first branch.
                Dim res As PromptResult = dokument.Editor.Drag(jig)

                If identifikator = 1 Then
                    'registracija XDATA

                    Dim regApps As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not regApps.Has("ISSObjekt") Then
                        regApps.UpgradeOpen()
                        Dim ra As New RegAppTableRecord() With {
                                    .Name = "ISSObjekt"
                                }
                        regApps.Add(ra)
                        tr.AddNewlyCreatedDBObject(ra, True)
                    End If
                    '-------------------napuni objekat-------------------------'

                    strDN1 = strdn
                    ' Same DN substitution and xdata layout as in the first branch, so both paths
                    ' produce identical data.
                    If strdn = "DN 50" And Mat_kan = "As" Then strDN1 = "DN 56"
                    Dim labela_d As Double
                    Dim labela_r As Double
                    labela_d = 4.4 * pomak_L * kf1 + 0.4 * pomak_L
                    labela_r = 0

                    Dim arrayTV(15) As TypedValue
                    arrayTV.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
                    arrayTV.SetValue(New TypedValue(1000, labela_d.ToString & ";" & labela_r.ToString), 1)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 2)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 3)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 4)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 5)
                    arrayTV.SetValue(New TypedValue(1000, "0;0"), 6)
                    arrayTV.SetValue(New TypedValue(1000, strDN1), 7)
                    arrayTV.SetValue(New TypedValue(1000, Tip_kan), 8)
                    arrayTV.SetValue(New TypedValue(1000, Mat_kan), 9)
                    arrayTV.SetValue(New TypedValue(1000, Pro_kan), 10)
                    arrayTV.SetValue(New TypedValue(1000, "SS"), 11)
                    arrayTV.SetValue(New TypedValue(1000, "ISSOsif_"), 12)
                    arrayTV.SetValue(New TypedValue(1000, "0"), 13)
                    arrayTV.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    arrayTV.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(arrayTV)
                    brefstep.XData = rb

                    'dodavanje bloka u drawing za objektni modul
                    brefstep.Position = New Point3d(brefstep.Position.X, brefstep.Position.Y, 0)

                    Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    btr.AppendEntity(brefstep)
                    tr.AddNewlyCreatedDBObject(brefstep, True)

                    regApps.Dispose()
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' The definition already existed, so on rejection the drawing is left
                    ' unchanged.
                    brefstep.Dispose()
                End If
            End If

        End Using
    End Sub

#End Region

End Module
