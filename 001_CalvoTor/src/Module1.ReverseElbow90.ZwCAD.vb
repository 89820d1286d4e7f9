' Builds a quarter-turn elbow symbol as a named block definition, lets the user place a reference
' to it by dragging, and tags the placed reference with extended data under the "ISSObjekt"
' application. The definition holds two concentric arcs and outline segments in colour index 50.
' It is created only when its name, built from the layer-name argument and the DN number, is
' missing from the block table; later calls skip the geometry and reuse it. The method reads
' module-level state shared with the rest of the module: the sizing factors sirinaDN, kf and
' decRazlika, the Tip_kan, Mat_kan and Pro_kan strings, the layer strLejer, and the identifikator
' flag that decides after the drag whether the insertion is kept. All work runs in one transaction
' that is committed only when that flag reads 1, so a declined placement leaves the drawing
' unchanged.
Option Explicit On
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Colors
Imports ZwSoft.ZwCAD.ApplicationServices

Partial Public Module Module1

    ''' <summary>
    ''' strdn is expected to carry a three-character prefix followed by the size number. decRad
    ''' scales the arc radii only when the definition is new. dbRot becomes the reference's rotation
    ''' in radians, and imeLejera becomes part of the block name.
    ''' </summary>
    Public Sub ReverseElbow90(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim ptcentar As Point3d = New Point3d(0, 0, 0)
        ' Mid starting at position 4 drops the first three characters, so "DN 110" (length 6)
        ' becomes Mid(..., 4, 3) = "110". A three-character strdn yields an empty string, and a
        ' shorter one gives Mid a negative length, which makes it throw.
        Dim strDnBroj As String = Mid(strdn, 4, Len(strdn) - 3)
        ' Every change below, including a newly created block definition, stays inside this
        ' transaction. Leaving the Using block without Commit aborts it, which is how a declined
        ' placement is rolled back.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' The name joins the prefix, imeLejera and the DN number, e.g. "K" with "DN 110" gives
            ' "ISSOe901_REALK_110". The same pair always maps to the same definition, so geometry
            ' built with the first decRad is reused by later calls whatever their decRad.
            If Not acBlkTbl.Has("ISSOe901_REAL" & imeLejera & "_" & strDnBroj) Then
                ' The table was opened for read and must be upgraded to write before Add accepts
                ' the new record.
                acBlkTbl.UpgradeOpen()
                Dim acBlkTblRec As New BlockTableRecord
                acBlkTblRec.Name = "ISSOe901_REAL" & imeLejera & "_" & strDnBroj
                ' A non-explodable definition keeps placed references from being broken into loose
                ' arcs and lines.
                acBlkTblRec.Explodable = False
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                Dim ptArc1 As Point3d
                Dim ptArc2 As Point3d
                Dim ptArc3 As Point3d
                Dim ptArc4 As Point3d
                Dim ptLine1 As Point3d
                Dim ptLine2 As Point3d
                Dim ptLine3 As Point3d
                Dim ptLine4 As Point3d
                Dim ptLine5 As Point3d
                Dim ptLine6 As Point3d
                Dim ptLine7 As Point3d
                Dim ptLine8 As Point3d
                Dim ptLine9 As Point3d
                Dim ptLine10 As Point3d
                Dim ptLine11 As Point3d
                Dim ptLine12 As Point3d
                Dim ptLine13 As Point3d
                Dim ptLine14 As Point3d
                Dim ptLine16 As Point3d
                Dim ptLine17 As Point3d
                Dim ptLine18 As Point3d
                Dim ptLine19 As Point3d
                Dim ptLine20 As Point3d
                Dim ptLine21 As Point3d
                Dim ptLine22 As Point3d
                Dim ptLine23 As Point3d
                Dim ptLine24 As Point3d
                Dim ptLine25 As Point3d
                ' The angle arguments approximate π/2, 3π/2 and π radians. The step 1.6*sirinaDN
                ' is half of the 3.2*sirinaDN band that separates the inner and outer arcs, and
                ' ptArc3 is reached from the origin by two such half-band steps.
                ptArc1 = PolarPoint(ptcentar, 1.57079633, 1.6 * sirinaDN)
                ptArc2 = PolarPoint(ptcentar, 4.71238898, 1.6 * sirinaDN)
                ptArc3 = PolarPoint(ptArc1, 3.141592653, 1.6 * sirinaDN)
                ' ptArc4, the shared centre of both arcs, is reached from ptArc3 by two steps of
                ' the inner radius 2*decRad*kf, first at π and then at π/2.
                ptLine1 = PolarPoint(ptArc3, 3.141592653, ((2 * decRad) * kf))
                ptArc4 = PolarPoint(ptLine1, 1.57079633, ((2 * decRad) * kf))

                Dim acArc1 As Arc
                ' Arc angles run counter-clockwise from start to end, so 3π/2 to 0 sweeps exactly
                ' one quarter turn. For example, decRad 50 and kf 1 give an inner radius of 100.
                acArc1 = New Arc(ptArc4, ((2 * decRad) * kf), 4.71238898, 0)
                acArc1.Center = ptArc4
                acArc1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acArc1)
                acTrans.AddNewlyCreatedDBObject(acArc1, True)

                Dim acArc2 As Arc
                ' The outer arc has the same centre and sweep. With sirinaDN 10 its radius is 100
                ' + 32 = 132, so the wall between the arcs is 3.2*sirinaDN wide.
                acArc2 = New Arc(ptArc4, ((2 * decRad) * kf) + (3.2 * sirinaDN), 4.71238898, 0)
                acArc2.Center = ptArc4
                acArc2.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acArc2)
                acTrans.AddNewlyCreatedDBObject(acArc2, True)

                ' Points for the first end outline: ptLine3 is one outer radius (3.2*sirinaDN +
                ' 2*decRad*kf) from ptLine2 at π, and ptLine4 is one band width from ptLine3 at
                ' π/2.
                ptLine2 = PolarPoint(ptArc2, 0, 1.6 * sirinaDN)
                ptLine3 = PolarPoint(ptLine2, 3.141592653, (3.2 * sirinaDN) + ((2 * decRad) * kf))
                ptLine4 = PolarPoint(ptLine3, 1.57079633, 3.2 * sirinaDN)
                ' ptLine5 and ptLine10 step a further 0.7*sirinaDN outward from ptLine3 and
                ' ptLine4 in opposite directions, so the steps between them add up to 0.7 + 3.2 +
                ' 0.7 = 4.6 times sirinaDN. ptLine6 and ptLine11 then sit 0.4*decRad*kf further
                ' along π.
                ptLine5 = PolarPoint(ptLine3, 4.71238898, 0.7 * sirinaDN)

                ptLine6 = PolarPoint(ptLine5, 3.14159265, 0.4 * decRad * kf)
                ptLine7 = PolarPoint(ptLine6, 1.57079633, 0.3 * sirinaDN)
                ptLine8 = PolarPoint(ptLine7, 3.14159265, (2 * decRad) * kf)
                ' 0.5657 is about 0.4 times √2, so a step of 0.5657*sirinaDN at 3π/4 (or 5π/4 for
                ' ptLine14) has components of about 0.4*sirinaDN on each axis.
                ptLine9 = PolarPoint(ptLine8, 2.35619449, 0.5657 * sirinaDN)
                ptLine10 = PolarPoint(ptLine4, 1.57079633, 0.7 * sirinaDN)
                ptLine11 = PolarPoint(ptLine10, 3.14159265, 0.4 * decRad * kf)
                ptLine12 = PolarPoint(ptLine11, 4.71238898, 0.3 * sirinaDN)
                ptLine13 = PolarPoint(ptLine12, 3.14159265, (2 * decRad) * kf)
                ptLine14 = PolarPoint(ptLine13, 3.92699082, 0.5657 * sirinaDN)

                ' Each segment gets database defaults before colour index 50 is applied, because
                ' SetDatabaseDefaults resets the colour. The variable acLine1 is reused for every
                ' segment; each new Line belongs to the definition once it is appended and
                ' registered with the transaction.
                Dim acLine1 As Line
                acLine1 = New Line(ptLine5, ptLine10)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                ' Together with the ptLine5–ptLine10 segment, the next three segments close the
                ' four-sided loop ptLine5–ptLine10–ptLine11–ptLine6.
                acLine1 = New Line(ptLine5, ptLine6)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine10, ptLine11)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine11, ptLine6)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine7, ptLine8)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine12, ptLine13)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                ' The segments ptLine8–ptLine13, ptLine13–ptLine14, ptLine8–ptLine9 and
                ' ptLine9–ptLine14 close a second loop, ptLine8–ptLine9–ptLine14–ptLine13.
                acLine1 = New Line(ptLine8, ptLine13)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine13, ptLine14)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine8, ptLine9)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine9, ptLine14)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                ' Points for the second end outline: ptLine16 is one inner radius from ptArc3 and
                ' ptLine17 one outer radius from ptLine2, both at π/2. From there the same step
                ' sizes as the first outline (0.5657*sirinaDN, 2*decRad*kf, 0.3*sirinaDN and
                ' 0.4*decRad*kf) are used in reverse order.
                ptLine16 = PolarPoint(ptArc3, 1.57079633, ((2 * decRad) * kf))
                ptLine17 = PolarPoint(ptLine2, 1.57079633, (3.2 * sirinaDN) + ((2 * decRad) * kf))
                ptLine18 = PolarPoint(ptLine16, 2.35619449, 0.5657 * sirinaDN)
                ptLine19 = PolarPoint(ptLine18, 1.57079633, ((2 * decRad) * kf))
                ptLine20 = PolarPoint(ptLine19, 3.14159265, 0.3 * sirinaDN)
                ptLine21 = PolarPoint(ptLine20, 1.57079633, 0.4 * decRad * kf)
                ptLine22 = PolarPoint(ptLine17, 0.78539816, 0.5657 * sirinaDN)
                ptLine23 = PolarPoint(ptLine22, 1.57079633, ((2 * decRad) * kf))
                ptLine24 = PolarPoint(ptLine23, 0, 0.3 * sirinaDN)
                ptLine25 = PolarPoint(ptLine24, 1.57079633, 0.4 * decRad * kf)

                ' The next segments form the loop ptLine16–ptLine18–ptLine22–ptLine17, then the
                ' connectors ptLine18–ptLine19 and ptLine22–ptLine23, and finally the loop
                ' ptLine20–ptLine24–ptLine25–ptLine21.
                acLine1 = New Line(ptLine17, ptLine16)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine22, ptLine18)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine16, ptLine18)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine17, ptLine22)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine18, ptLine19)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine22, ptLine23)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine20, ptLine24)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine20, ptLine21)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine24, ptLine25)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                acLine1 = New Line(ptLine21, ptLine25)
                acLine1.SetDatabaseDefaults(acCurDb)
                acLine1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine1)
                acTrans.AddNewlyCreatedDBObject(acLine1, True)

                ' Looking the name up returns the id of the definition added above, which the
                ' reference needs.
                Dim blkRecId As ObjectId
                blkRecId = acBlkTbl(acBlkTblRec.Name)


                ' The reference starts at the origin with rotation dbRot. Editor.Drag then runs
                ' the insertBlock object on it, and the Position it holds afterwards is read
                ' below.
                Dim NoviObjekt As New BlockReference(ptcentar, blkRecId)
                ' identifikator is cleared before the drag and read right after it. Only the value
                ' 1 keeps the insertion, so a 1 left over from an earlier call cannot carry over.
                identifikator = 0
                NoviObjekt.Rotation = dbRot

                Dim VstavljanjeObjekta As New insertBlock(NoviObjekt)

                acDoc.Editor.Drag(VstavljanjeObjekta)

                ' Any other value skips everything below and disposes the reference that was never
                ' added. The transaction also stays uncommitted, so the definition created above
                ' is rolled back as well.
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    ' XData can only be attached under an application name that is registered in
                    ' the RegAppTable, so the name is added on first use. Later calls find it and
                    ' only read the table.
                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    ' DN starts as the incoming label and is replaced only for the listed size and
                    ' material pairs. For example, "DN 110" becomes "DN 100" for both "SML" and
                    ' "As", while "DN 50" becomes "DN 56" only for "As". Every other pair keeps
                    ' strdn unchanged, and the block name still uses the original number.
                    Dim DN As String
                    DN = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then DN = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then DN = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then DN = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then DN = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then DN = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then DN = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then DN = "DN 150"

                    Dim xja As Double
                    Dim xja1 As Double
                    ' Worked example: decRazlika 10, kf 1 and sirinaDN 10 give xja = 44 + 20 = 64
                    ' and xja1 = 24 + 4 = 28, stored as "64;28". Double.ToString follows the
                    ' current culture, so fractional values carry that culture's decimal
                    ' separator.
                    xja = (4.4 * decRazlika * kf) + (2 * sirinaDN)
                    xja1 = (2.4 * decRazlika * kf) + (0.4 * sirinaDN)
                    ' An upper bound of 15 gives 16 slots, numbered 0 to 15. Slot 0 holds the
                    ' application name, because an XData group must begin with it.
                    Dim typedValues(15) As TypedValue
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    ' Slots 1 and 6 hold the same "xja;xja1" pair, and slots 2 to 5 hold "0;0".
                    ' Only position tells the entries apart, so inserting or reordering a slot
                    ' shifts the meaning of every later value.
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xja.ToString & ";" & xja1.ToString), 1)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xja.ToString & ";" & xja1.ToString), 6)
                    ' Slot 7 gets the possibly remapped DN, and slots 8 to 10 get the current
                    ' module-level Tip_kan, Mat_kan and Pro_kan. Slots 11 to 15 hold fixed markers
                    ' such as "L90" and "ISSOe901_".
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN), 7)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe901_"), 12)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim acResBuf As New ResultBuffer(typedValues)
                    Dim acEnt1 As BlockReference
                    acEnt1 = NoviObjekt

                    acEnt1.XData = acResBuf
                    ' X and Y from the drag are kept and Z is forced to 0, so the reference is
                    ' stored on the XY plane.
                    acEnt1.Position = New Point3d(acEnt1.Position.X, acEnt1.Position.Y, 0)
                    ' SetDatabaseDefaults assigns the database's default layer, so strLejer must
                    ' be set after it to take effect.
                    acEnt1.SetDatabaseDefaults(acCurDb)
                    acEnt1.Layer = strLejer
                    Dim acBlkTblRec1 As BlockTableRecord
                    ' Model space is opened for write to receive the reference. Once the reference
                    ' is appended and registered with the transaction, the database owns it.
                    acBlkTblRec1 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch sets model space's Origin to the origin point; the branch
                    ' for an existing definition leaves it alone.
                    acBlkTblRec1.Origin = ptcentar
                    acBlkTblRec1.AppendEntity(acEnt1)
                    acTrans.AddNewlyCreatedDBObject(acEnt1, True)
                    acRegAppTbl.Dispose()
                    ' Commit keeps the new definition, the application name if it was new, and the
                    ' placed reference together.
                    acTrans.Commit()

                Else
                    ' The reference was never added to the database, so it is disposed here
                    ' directly. The uncommitted transaction then discards the new definition.
                    NoviObjekt.Dispose()
                End If

            Else
                ' Branch for an existing definition: no geometry is built and decRad has no
                ' effect. The remaining steps repeat the placement and tagging above.
                Dim imeBloka As String = "ISSOe901_REAL" & imeLejera & "_" & strDnBroj
                Dim idBloka As ObjectId
                idBloka = acBlkTbl(imeBloka)
                Dim NoviObjekt As New BlockReference(ptcentar, idBloka)
                ' This is the same reset-then-check of identifikator as in the first branch.
                identifikator = 0
                NoviObjekt.Rotation = dbRot
                Dim VstavljanjeObjekta As New insertBlock(NoviObjekt)
                acDoc.Editor.Drag(VstavljanjeObjekta)

                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    If Not acRegAppTbl.Has("ISSObjekt") Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If


                    Dim DN As String
                    DN = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then DN = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then DN = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then DN = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then DN = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then DN = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then DN = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then DN = "DN 150"

                    Dim xja As Double
                    Dim xja1 As Double
                    ' The same formulas are used as above, so a reused definition gets identical
                    ' XData for equal module values.
                    xja = (4.4 * decRazlika * kf) + (2 * sirinaDN)
                    xja1 = (2.4 * decRazlika * kf) + (0.4 * sirinaDN)
                    Dim typedValues(15) As TypedValue
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xja.ToString & ";" & xja1.ToString), 1)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, xja.ToString & ";" & xja1.ToString), 6)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN), 7)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe901_"), 12)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim acResBuf As New ResultBuffer(typedValues)
                    Dim acEnt1 As BlockReference
                    acEnt1 = NoviObjekt

                    acEnt1.XData = acResBuf
                    acEnt1.Position = New Point3d(acEnt1.Position.X, acEnt1.Position.Y, 0)
                    acEnt1.SetDatabaseDefaults(acCurDb)
                    acEnt1.Layer = strLejer
                    Dim acBlkTblRec1 As BlockTableRecord
                    acBlkTblRec1 = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                    ' Model space's Origin is not changed in this branch.
                    acBlkTblRec1.AppendEntity(acEnt1)
                    acTrans.AddNewlyCreatedDBObject(acEnt1, True)
                    acRegAppTbl.Dispose()
                    ' Here Commit keeps only the application name, if it was new, and the
                    ' reference, since the definition already existed.
                    acTrans.Commit()

                Else
                    ' Declined placement: nothing was added, and the transaction aborts when the
                    ' Using block ends.
                    NoviObjekt.Dispose()
                End If
            End If
        End Using
    End Sub


End Module
