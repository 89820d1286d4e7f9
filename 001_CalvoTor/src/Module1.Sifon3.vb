' Draws and places one kind of symbol in the active AutoCAD drawing. Sifon3 builds a
' non-explodable block definition of lines and a circle, scaled by 1.5625 and kf1, the first time
' a given imeLejera and decDNveci pair is seen, and then lets the user position a reference to it
' with the insertBlock jig. Both branches share the same insertion flow: the global identifikator
' is cleared to 0 before Editor.Drag, and the reference is only added when it reads 1 afterwards.
' On acceptance the reference gets a 16-field ISSObjekt XData record built from the arguments and
' the globals Mat_kan, Tip_kan and Pro_kan. It is then flattened to Z = 0 and appended to model
' space, and the single transaction is committed; otherwise the reference is disposed and nothing
' is committed.
Imports Microsoft.VisualBasic
Imports OpenMode = Autodesk.AutoCAD.DatabaseServices.OpenMode
Imports System
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.BoundaryRepresentation
Partial Public Module Module1

    ''' <summary>
    ''' strdn is written to XData field 7, with one substitution; imeLejera and decDNveci form the
    ''' block name; dbRot is the starting rotation in radians, applied before dragging.
    ''' </summary>
    Public Sub Sifon3(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' dblMerilo scales the square frame and the side assembly, and dblHmerilo scales the
        ' bottom assembly; both are 1.5625, so for example 4 * dblMerilo = 6.25 is the half-width
        ' of the frame.
        Dim dblMerilo As Double = 1.5625
        Dim dblHmerilo As Double = 1.5625
        ' Assigned only after acceptance, to the same gap used to place the bottom and side
        ' assemblies: 4.4 * 1.5625 * kf1 + 0.625 = 6.875 * kf1 + 0.625.
        Dim dblKotaEV As Double

        Dim point0 As Point3d = New Point3d(0, 0, 0)

        ' One transaction covers both creating the definition and inserting the reference; if it
        ' ends without Commit, disposal by Using aborts it, so a cancelled drag also discards a
        ' block definition created in this call.
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' The name depends only on imeLejera and decDNveci, so an existing definition is
            ' reused as it stands and is not redrawn if kf1 differs from when it was built.
            If Not bt.Has("ISSOsif3_REAL" + imeLejera + decDNveci.ToString) Then
                bt.UpgradeOpen()
                Dim btr As New BlockTableRecord()
                btr.Name = "ISSOsif3_REAL" + imeLejera + decDNveci.ToString

                Dim L As Line
                ' Angles are radians: 4.71238898 ≈ 3π/2 (down), 3.14159265 ≈ π (left), 1.57079633
                ' ≈ π/2 (up), 0 is right. p1 is on the frame's bottom edge (y = -6.25) and p2 lies
                ' the dblKotaEV gap below it; neither is drawn, they only locate the base.
                Dim p1 As Point3d = PolarPoint(point0, 4.71238898, 4 * dblMerilo)
                Dim p2 As Point3d = PolarPoint(p1, 4.71238898, 4.4 * dblMerilo * kf1 + 0.4 * dblMerilo)
                ' p3 and p4 are 2.3 * 1.5625 = 3.59375 either side of x = 0, giving a 7.1875 wide
                ' base centred under the frame.
                Dim p3 As Point3d = PolarPoint(p2, 3.14159265, 2.3 * dblHmerilo)
                Dim p4 As Point3d = PolarPoint(p3, 0, 4.6 * dblHmerilo)
                Dim p5 As Point3d = PolarPoint(p3, 1.57079633, 0.4 * dblHmerilo * kf1)
                Dim p6 As Point3d = PolarPoint(p5, 0, 0.3 * dblHmerilo)
                Dim p7 As Point3d = PolarPoint(p6, 1.57079633, 2 * dblHmerilo * kf1)

                ' A 0.5657 step at 45° moves about 0.4 in x and in y before scaling, so p8 sits
                ' 0.625 right of and 0.625 above p7; p13 mirrors this at 135° (2.35619449).
                Dim p8 As Point3d = PolarPoint(p7, 0.78539816, 0.5657 * dblHmerilo)
                Dim p9 As Point3d = PolarPoint(p8, 1.57079633, 2 * dblHmerilo * kf1)
                Dim p10 As Point3d = PolarPoint(p4, 1.57079633, 0.4 * dblHmerilo * kf1)
                Dim p11 As Point3d = PolarPoint(p10, 3.14159265, 0.3 * dblHmerilo)
                Dim p12 As Point3d = PolarPoint(p11, 1.57079633, 2 * dblHmerilo * kf1)
                Dim p13 As Point3d = PolarPoint(p12, 2.35619449, 0.5657 * dblHmerilo)

                Dim p14 As Point3d = PolarPoint(p13, 1.57079633, 2 * dblHmerilo * kf1)

                ' p3-p4, p3-p5, p4-p10 and p5-p10 form the base rectangle, 0.625 * kf1 high; p6-p7
                ' and p11-p12 are the stem sides, set 0.46875 inside its ends.
                L = New Line(p3, p4)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p3, p5)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p4, p10)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p5, p10)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p6, p7)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p11, p12)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p7, p8)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p12, p13)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p7, p12)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p8, p13)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                ' p8-p9 and p13-p14 get no ColorIndex, so they keep the colour from
                ' SetDatabaseDefaults rather than colour 50.
                L = New Line(p8, p9)
                L.SetDatabaseDefaults(db)
                btr.AppendEntity(L)
                L = New Line(p13, p14)
                L.SetDatabaseDefaults(db)
                btr.AppendEntity(L)

                Dim obCircle As Circle
                obCircle = New Circle
                obCircle.SetDatabaseDefaults(db)
                obCircle.Center = point0
                ' Radius 3 * 1.5625 = 4.6875, so the circle fits inside the 12.5 by 12.5 square
                ' drawn next.
                obCircle.Radius = 3 * dblHmerilo
                obCircle.ColorIndex = 50
                btr.AppendEntity(obCircle)

                Dim p16, p17, p18, p19 As Point3d
                Dim p20, p21, p22, p23 As Point3d
                Dim p24 As Point3d
                ' p16 and p19 are 6.25 left and right of the origin; with p17/p18 and p20/p21 6.25
                ' above and below them, the four lines make a square centred on the insertion
                ' point. p22 and p23 mark y = 2.5 and y = -2.5 on its left edge.
                p16 = PolarPoint(point0, 3.14159265, 4 * dblMerilo)
                p17 = PolarPoint(p16, 1.57079633, 4 * dblMerilo)
                p18 = PolarPoint(p16, 4.71238898, 4 * dblMerilo)
                p19 = PolarPoint(point0, 0, 4 * dblMerilo)
                p20 = PolarPoint(p19, 1.57079633, 4 * dblMerilo)
                p21 = PolarPoint(p19, 4.71238898, 4 * dblMerilo)
                p22 = PolarPoint(p16, 1.57079633, 1.6 * dblMerilo)
                p23 = PolarPoint(p16, 4.71238898, 1.6 * dblMerilo)

                L = New Line(p17, p18)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p20, p21)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p18, p21)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p17, p20)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)

                ' The side assembly repeats the bottom one turned by 90°: p24 is the same
                ' dblKotaEV gap left of the frame's left edge, and p25-p26 is a vertical line from
                ' y = -2.5 to y = 2.5.
                p24 = PolarPoint(p16, 3.14159265, 4.4 * dblMerilo * kf1 + 0.4 * dblMerilo)
                Dim p25 As Point3d
                p25 = PolarPoint(p24, 4.71238898, 1.6 * dblMerilo)
                Dim p26, p27 As Point3d
                p26 = PolarPoint(p25, 1.57079633, 3.2 * dblMerilo)
                L = New Line(p25, p26)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                ' 5.49778714 ≈ 7π/4 steps down and right, so p27 is 0.625 right of and 0.625 below
                ' p25; p28 to p30 then run right, and down 0.46875, to the lower flange.
                p27 = PolarPoint(p25, 5.49778714, 0.5657 * dblMerilo)
                L = New Line(p25, p27)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                Dim p28, p29, p30, p31, p32 As Point3d
                p28 = PolarPoint(p27, 0, 2 * dblMerilo * kf1)
                L = New Line(p27, p28)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                p29 = PolarPoint(p28, 4.71238898, 0.3 * dblMerilo)
                L = New Line(p28, p29)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                p30 = PolarPoint(p29, 0, 0.4 * dblMerilo * kf1)
                L = New Line(p29, p30)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                p31 = PolarPoint(p26, 0.78539816, 0.5657 * dblMerilo)
                L = New Line(p26, p31)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                p32 = PolarPoint(p31, 0, 2 * dblMerilo * kf1)
                L = New Line(p31, p32)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                Dim p33, p34 As Point3d
                p33 = PolarPoint(p32, 1.57079633, 0.3 * dblMerilo)
                L = New Line(p32, p33)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                p34 = PolarPoint(p33, 0, 0.4 * dblMerilo * kf1)
                L = New Line(p33, p34)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                ' p29-p33, p27-p31 and p30-p34 are the vertical cross lines that close the flange
                ' outlines.
                L = New Line(p29, p33)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                L = New Line(p27, p31)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)

                L = New Line(p30, p34)
                L.SetDatabaseDefaults(db)
                L.ColorIndex = 50
                btr.AppendEntity(L)
                Dim p35 As Point3d
                ' Traced: p34.y = 2.5 + 0.625 + 0.46875 = 3.59375, so p35.y = 3.59375 - 1.09375 =
                ' 2.5, and likewise p36.y = -2.5. p35-p22 and p36-p23 are therefore horizontal
                ' lines, in the default colour, that join the side assembly to the frame at y =
                ' ±2.5.
                p35 = PolarPoint(p34, 4.71238898, 0.7 * dblMerilo)
                Dim p36 As Point3d
                p36 = PolarPoint(p30, 1.57079633, 0.7 * dblMerilo)
                L = New Line(p35, p22)
                L.SetDatabaseDefaults(db)
                btr.AppendEntity(L)
                L = New Line(p36, p23)
                L.SetDatabaseDefaults(db)
                btr.AppendEntity(L)

                ' Marked non-explodable so placed references cannot be broken into loose entities;
                ' the flag is set before the record joins the table.
                btr.Explodable = False
                ' The record has to be added to the BlockTable, which UpgradeOpen opened for
                ' write, and registered with the transaction before its ObjectId can be looked up
                ' by name.
                bt.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                Dim objectID As ObjectId

                objectID = bt.Item(btr.Name)

                ' The reference starts at the origin; its final position comes from the jig.
                Dim br As New BlockReference(point0, objectID)
                ' identifikator is shared module state, reset here so that only a value of 1 after
                ' the drag counts as acceptance.
                identifikator = 0
                br.Rotation = dbRot

                Dim jig As New insertBlock(br)
                doc.Editor.Drag(jig)

                If identifikator = 1 Then
                    ' The application name has to exist in the RegAppTable before XData under it
                    ' is assigned, so it is registered on first use within the same transaction.
                    Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If
                    Dim string1 As String
                    Dim dblKotaEVunos As Double
                    string1 = strdn
                    ' Only DN 50 combined with Mat_kan "As" is relabelled DN 56; every other
                    ' diameter string is stored unchanged.
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        string1 = "DN 56"
                    End If
                    ' This is the same expression that offsets the base from the frame, so field 1
                    ' records that gap: with kf1 = 1 it is 7.5, stored as "7.5;0" using the
                    ' current culture's number format.
                    dblKotaEV = 4.4 * dblMerilo * kf1 + 0.4 * dblMerilo
                    dblKotaEVunos = 0
                    ' xdataValues(15) holds 16 entries, indices 0 to 15. Index 0 must be the
                    ' registered application name. Readers depend on the fixed position of each
                    ' field (7 diameter, 8 type, 9 material, 10 profile).
                    Dim xdataValues(15) As TypedValue

                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dblKotaEV.ToString + ";" + dblKotaEVunos.ToString), 1)
                    ' Fields 2 to 6 are fixed "0;0" pairs and fields 11 to 15 are fixed markers;
                    ' only fields 1 and 7 to 10 vary with input.
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, string1), 7)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "S"), 11)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif3_"), 12)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(xdataValues)
                    br.XData = rb
                    ' Flattens the dragged position to Z = 0, so the reference lies in the XY
                    ' plane whatever elevation the jig produced.
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                    ' Model space is opened for write only after acceptance, so a cancelled drag
                    ' does not open it.
                    Dim btr5 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr5.Origin = point0
                    btr5.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)
                    rat.Dispose()
                    ' Commit makes the definition, the RegApp record and the reference permanent
                    ' together.
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' The reference was never added to the database, so it is disposed here; with
                    ' no Commit, a definition created above is rolled back too.
                    br.Dispose()
                End If
            Else
                ' The definition already exists, so only the insertion flow runs; it matches the
                ' branch above except that model space Origin is not set.
                Dim blockName As String
                blockName = "ISSOsif3_REAL" + imeLejera + decDNveci.ToString
                Dim objectID As ObjectId
                objectID = bt.Item(blockName)
                Dim br As New BlockReference(point0, objectID)
                identifikator = 0
                br.Rotation = dbRot
                Dim jig As New insertBlock(br)

                doc.Editor.Drag(jig)

                If identifikator = 1 Then
                    Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord()
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        tr.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    Dim string1 As String
                    Dim dblKotaEVunos As Double
                    string1 = strdn
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        string1 = "DN 56"
                    End If
                    ' Recomputed from the current kf1, so field 1 follows kf1 at insertion time,
                    ' not the kf1 the reused definition was drawn with.
                    dblKotaEV = 4.4 * dblMerilo * kf1 + 0.4 * dblMerilo
                    dblKotaEVunos = 0
                    Dim xdataValues(15) As TypedValue

                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dblKotaEV.ToString + ";" + dblKotaEVunos.ToString), 1)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, string1), 7)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "S"), 11)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif3_"), 12)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(xdataValues)
                    br.XData = rb
                    br.Position = New Point3d(br.Position.X, br.Position.Y, 0)
                    Dim btr5 As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    btr5.AppendEntity(br)
                    tr.AddNewlyCreatedDBObject(br, True)
                    rat.Dispose()
                    tr.Commit()
                    tr.Dispose()
                Else
                    ' Cancelled drag: nothing was added to the database, so disposing the
                    ' unattached reference leaves the drawing unchanged.
                    br.Dispose()
                End If
            End If

        End Using
    End Sub

End Module
