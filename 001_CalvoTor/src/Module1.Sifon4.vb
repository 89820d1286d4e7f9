' Builds a named block definition for a four-part siphon symbol on first use, lets the user drag
' an instance of it into place, and stores pipe attributes on the placed instance as extended
' data. Sifon4 opens a single transaction, draws the geometry only when the block name is not yet
' in the block table, and otherwise reuses the existing definition. Both branches then rely on
' module-level state: kf1 scales the drawn lengths, identifikator tells whether the drag was
' accepted, and Mat_kan, Tip_kan and Pro_kan feed the extended data. The transaction is committed
' only when the drag is accepted. Otherwise it ends uncommitted inside the Using block, so nothing
' from this call stays in the drawing, not even a newly built definition.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Windows
Imports System.Windows
Imports System.Data.OleDb
Imports System
Imports System.Windows.Forms
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Module Module1

    ''' <summary>
    ''' Only strdn, decDNveci, dbRot and imeLejera are read here: decDNveci and imeLejera form the
    ''' block name, dbRot sets the preview rotation, and strdn becomes the diameter text in the
    ''' extended data.
    ''' </summary>
    Public Sub Sifon4(ByVal strdn As String, ByVal decDNveci As Integer, ByVal decDNmanji As Integer, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)

        ' Get the current document and database, and start a transaction
        Dim acDoc As Document = acadApp.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        ' The two constants have the same value, so each length below is a multiple of 1.5625
        ' drawing units. For example, 4 units is 6.25 and the circle radius of 3 units is 4.6875.
        Const dbOdmicanje As Double = 1.5625
        Const osnovnaJedinica As Double = 1.5625

        ' The block's base point and the insertion point before dragging; all geometry is placed
        ' relative to it.
        Dim acPt3d As New Point3d(0, 0, 0)
        ' Start a transaction
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            ' The table is opened read-only and upgraded to write only when a new record has to be
            ' added.
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Check if the block already exists
            If Not acBlkTbl.Has("ISSOsif4_REAL" & imeLejera & decDNveci.ToString) Then
                ' The name depends only on imeLejera and decDNveci (for example "K1" and 200 give
                ' "ISSOsif4_REALK1200"). The drawn lengths depend on kf1, but an existing
                ' definition is reused as it is, so kf1 affects the geometry only when a name is
                ' first created.
                acBlkTbl.UpgradeOpen()
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = New BlockTableRecord()
                acBlkTblRec.Name = "ISSOsif4_REAL" & imeLejera & decDNveci.ToString

                ' Create your simple geometry
                Dim tacka1 As Point3d
                ' Every point is taken from an earlier one by PolarPoint with an angle in radians
                ' and a distance. The angles are multiples of π/4: 1.57079633 is π/2, 3.14159265
                ' is π, 4.71238898 is 3π/2, 3.92699082 is 5π/4 and 5.49778714 is 7π/4.
                tacka1 = PolarPoint(acPt3d, 1.57079633, 4 * dbOdmicanje)
                Dim tacka2 As Point3d
                ' This is the same offset as d1 in the extended data: 4.4·1.5625·kf1 + 0.4·1.5625,
                ' which is 7.5 when kf1 is 1. tacka1 and tacka2 are construction points only; no
                ' line ends on them.
                tacka2 = PolarPoint(tacka1, 1.57079633, 4.4 * dbOdmicanje * kf1 + 0.4 * dbOdmicanje)
                Dim tacka3 As Point3d
                tacka3 = PolarPoint(tacka2, 0, 2.3 * osnovnaJedinica)

                Dim tacka4, tacka5 As Point3d
                ' tacka4 goes back across tacka2 by twice tacka3's 2.3-unit offset, so the edge
                ' tacka3–tacka4 is centred on tacka2 and is 4.6 units (7.1875) long.
                tacka4 = PolarPoint(tacka3, 3.14159265, 4.6 * osnovnaJedinica)
                tacka5 = PolarPoint(tacka3, 4.71238898, 0.4 * osnovnaJedinica * kf1)
                Dim tacka6, tacka7 As Point3d
                tacka6 = PolarPoint(tacka5, 3.14159265, 0.3 * osnovnaJedinica)
                tacka7 = PolarPoint(tacka6, 4.71238898, 2 * osnovnaJedinica * kf1)
                Dim tacka8, tacka9 As Point3d
                ' 0.5657 is 0.4·√2 to four places, so this diagonal at 5π/4, like its mirror at
                ' 7π/4, spans 0.4 units on each axis.
                tacka8 = PolarPoint(tacka7, 3.92699082, 0.5657 * osnovnaJedinica)
                tacka9 = PolarPoint(tacka8, 4.71238898, 2 * osnovnaJedinica * kf1)
                Dim tacka10, tacka11 As Point3d
                tacka10 = PolarPoint(tacka4, 4.71238898, 0.4 * osnovnaJedinica * kf1)
                tacka11 = PolarPoint(tacka10, 0, 0.3 * osnovnaJedinica)
                Dim tacka12, tacka13 As Point3d
                tacka12 = PolarPoint(tacka11, 4.71238898, 2 * osnovnaJedinica * kf1)
                tacka13 = PolarPoint(tacka12, 5.49778714, 0.5657 * osnovnaJedinica)
                Dim tacka14 As Point3d
                tacka14 = PolarPoint(tacka13, 4.71238898, 2 * osnovnaJedinica * kf1)


                ' The lines pair each point with its mirror: a 0.4·kf1-unit band
                ' tacka3–tacka5–tacka10–tacka4, two inner walls inset 0.3 units, and two diagonals
                ' that narrow the walls toward tacka9 and tacka14.
                Dim acLine As Line
                acLine = New Line(tacka3, tacka4)
                acLine.SetDatabaseDefaults(acCurDb)
                ' Colour index 50 is set on most entities here; lines that skip this step keep the
                ' colour from SetDatabaseDefaults.
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka3, tacka5)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka4, tacka10)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka5, tacka10)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka6, tacka7)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka11, tacka12)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka7, tacka8)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka12, tacka13)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka7, tacka12)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka8, tacka13)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' These last two lines of the upper branch have no colour set, unlike the rest of
                ' its outline.
                acLine = New Line(tacka8, tacka9)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka13, tacka14)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)


                ' The lower branch uses the same distances as the upper one, with every angle
                ' turned by π. It therefore mirrors the upper branch through the block origin, and
                ' its two end lines also keep the default colour.
                Dim tacka16 As Point3d
                tacka16 = PolarPoint(acPt3d, 4.71238898, 4 * dbOdmicanje)
                Dim tacka17 As Point3d
                tacka17 = PolarPoint(tacka16, 4.71238898, 4.4 * dbOdmicanje * kf1 + 0.4 * dbOdmicanje)
                Dim tacka18 As Point3d
                tacka18 = PolarPoint(tacka17, 3.14159265, 2.3 * osnovnaJedinica)

                Dim tacka19, tacka20 As Point3d
                tacka19 = PolarPoint(tacka18, 0, 4.6 * osnovnaJedinica)
                tacka20 = PolarPoint(tacka18, 1.57079633, 0.4 * osnovnaJedinica * kf1)
                Dim tacka21, tacka22 As Point3d
                tacka21 = PolarPoint(tacka20, 0, 0.3 * osnovnaJedinica)
                tacka22 = PolarPoint(tacka21, 1.57079633, 2 * osnovnaJedinica * kf1)
                Dim tacka23, tacka24 As Point3d
                ' π/4 here pairs with the 5π/4 of the upper branch, so tacka23 narrows toward the
                ' axis just as tacka8 does.
                tacka23 = PolarPoint(tacka22, 0.78539816, 0.5657 * osnovnaJedinica)
                tacka24 = PolarPoint(tacka23, 1.57079633, 2 * osnovnaJedinica * kf1)
                Dim tacka25, tacka26 As Point3d
                tacka25 = PolarPoint(tacka19, 1.57079633, 0.4 * osnovnaJedinica * kf1)
                tacka26 = PolarPoint(tacka25, 3.14159265, 0.3 * osnovnaJedinica)
                Dim tacka27, tacka28 As Point3d
                tacka27 = PolarPoint(tacka26, 1.57079633, 2 * osnovnaJedinica * kf1)
                tacka28 = PolarPoint(tacka27, 2.35619449, 0.5657 * osnovnaJedinica)
                Dim tacka29 As Point3d
                tacka29 = PolarPoint(tacka28, 1.57079633, 2 * osnovnaJedinica * kf1)

                acLine = New Line(tacka18, tacka19)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka18, tacka20)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka19, tacka25)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka20, tacka25)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka21, tacka22)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka26, tacka27)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka22, tacka23)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka27, tacka28)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka22, tacka27)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(tacka23, tacka28)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(tacka23, tacka24)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(tacka28, tacka29)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                ' A circle of 3 units (4.6875) around the base point, drawn inside the square
                ' built next.
                Dim acCircle As Circle
                acCircle = New Circle()
                acCircle.SetDatabaseDefaults(acCurDb)
                acCircle.Center = acPt3d
                acCircle.Radius = 3 * osnovnaJedinica
                acCircle.ColorIndex = 50
                acBlkTblRec.AppendEntity(acCircle)

                Dim tacka31, tacka32 As Point3d
                ' tacka31 and tacka34 sit 4 units on either side of the origin. Stepping 4 units
                ' at π/2 and 3π/2 from each gives the four corners of a square with a side of 8
                ' units (12.5).
                tacka31 = PolarPoint(acPt3d, 3.14159265, 4 * dbOdmicanje)
                tacka32 = PolarPoint(tacka31, 1.57079633, 4 * dbOdmicanje)
                Dim tacka33, tacka34 As Point3d
                tacka33 = PolarPoint(tacka31, 4.71238898, 4 * dbOdmicanje)
                tacka34 = PolarPoint(acPt3d, 0, 4 * dbOdmicanje)
                Dim tacka35, tacka36, tacka37, tacka38 As Point3d
                tacka35 = PolarPoint(tacka34, 1.57079633, 4 * dbOdmicanje)
                tacka36 = PolarPoint(tacka34, 4.71238898, 4 * dbOdmicanje)
                ' tacka37 and tacka38 lie on the square's tacka31 side, 1.6 units either way from
                ' its middle. The connector lines at the end of the drawing join them.
                tacka37 = PolarPoint(tacka31, 1.57079633, 1.6 * dbOdmicanje)
                tacka38 = PolarPoint(tacka31, 4.71238898, 1.6 * dbOdmicanje)

                ' The square's four sides, in the order left, right, bottom and top relative to
                ' the pairs built from tacka31 and tacka34.
                acLine = New Line(tacka32, tacka33)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(tacka35, tacka36)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(tacka33, tacka36)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(tacka32, tacka35)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka39, tacka40, tacka41 As Point3d
                ' The side part starts beyond tacka31 at the same distance as the branch offset
                ' above, so all three parts stand the same way from the square or circle. tacka40
                ' and tacka41 then lie 1.6 units either side of tacka39, and the line between them
                ' is 3.2 units long.
                tacka39 = PolarPoint(tacka31, 3.14159265, 4.4 * dbOdmicanje * kf1 + 0.4 * dbOdmicanje)
                tacka40 = PolarPoint(tacka39, 4.71238898, 1.6 * dbOdmicanje)
                tacka41 = PolarPoint(tacka40, 1.57079633, 3.2 * dbOdmicanje)

                acLine = New Line(tacka40, tacka41)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka42 As Point3d
                ' From here on the side part repeats the branch outline turned by a quarter turn.
                ' It has a diagonal, a 2·kf1 wall, a 0.3 step and a 0.4·kf1 band. Note that it is
                ' scaled by dbOdmicanje, which is equal in value to osnovnaJedinica.
                tacka42 = PolarPoint(tacka40, 5.49778714, 0.5657 * dbOdmicanje)
                acLine = New Line(tacka40, tacka42)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka43 As Point3d
                tacka43 = PolarPoint(tacka42, 0, 2 * dbOdmicanje * kf1)
                acLine = New Line(tacka42, tacka43)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka44 As Point3d
                ' Counted along the 3π/2 axis from tacka39, tacka44 is 1.6 + 0.4 (from the
                ' diagonal) + 0.3 = 2.3 units out. This matches the 2.3-unit half width of the
                ' branch bands.
                tacka44 = PolarPoint(tacka43, 4.71238898, 0.3 * dbOdmicanje)
                acLine = New Line(tacka43, tacka44)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka45 As Point3d
                tacka45 = PolarPoint(tacka44, 0, 0.4 * dbOdmicanje * kf1)
                acLine = New Line(tacka44, tacka45)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka46 As Point3d
                tacka46 = PolarPoint(tacka41, 0.78539816, 0.5657 * dbOdmicanje)
                acLine = New Line(tacka41, tacka46)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka47 As Point3d
                tacka47 = PolarPoint(tacka46, 0, 2 * dbOdmicanje * kf1)
                acLine = New Line(tacka46, tacka47)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka48 As Point3d
                tacka48 = PolarPoint(tacka47, 1.57079633, 0.3 * dbOdmicanje)
                acLine = New Line(tacka47, tacka48)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka49 As Point3d
                tacka49 = PolarPoint(tacka48, 0, 0.4 * dbOdmicanje * kf1)
                acLine = New Line(tacka48, tacka49)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' These join the mirrored halves of the side part: the outer band edge, the narrow
                ' end after the diagonals and the far band edge.
                acLine = New Line(tacka44, tacka48)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(tacka42, tacka46)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(tacka45, tacka49)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                Dim tacka50, tacka51 As Point3d
                ' Stepping 0.7 units back from the band's 2.3-unit offset gives 1.6 units. That is
                ' level with tacka37 and tacka38, so the two connector lines below meet the square
                ' at points set back from its corners.
                tacka50 = PolarPoint(tacka49, 4.71238898, 0.7 * dbOdmicanje)
                tacka51 = PolarPoint(tacka45, 1.57079633, 0.7 * dbOdmicanje)

                ' The two connector lines keep the default colour, like the branch end lines.
                acLine = New Line(tacka50, tacka37)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(tacka51, tacka38)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                ' Instances of this block cannot be exploded into loose lines, so the symbol and
                ' its attached extended data stay together as one entity.
                acBlkTblRec.Explodable = False


                ' The record must be in the block table before the transaction is told about it.
                ' Otherwise it would not be saved on commit or rolled back when the transaction
                ' ends.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                ' Get the id of the new block table record
                Dim blkId As ObjectId = acBlkTbl(acBlkTblRec.Name)

                ' Insert an instance of the block
                Dim acBlkRef As New BlockReference(acPt3d, blkId)
                ' identifikator is cleared before the drag and read after it. Only a value of 1
                ' here leads to insertion; any other value is treated as a cancelled placement.
                identifikator = 0

                ' The rotation is set before dragging, so the preview already shows the symbol
                ' turned by dbRot.
                acBlkRef.Rotation = dbRot

                ' Let the user place the block
                Dim placeblock As New insertBlock(acBlkRef)
                ' The user chooses the position here. insertBlock receives the reference and is
                ' the only thing between the reset above and the check below that can set
                ' identifikator to 1.
                acDoc.Editor.Drag(placeblock)

                ' Add the new object to the block table record and the transaction

                If identifikator = 1 Then

                    '========== Create new application ========================

                    ' Add a new RegAppTable record
                    ' named "ISSObjekt"
                    ' if it does not already exist

                    Dim regTbl As RegAppTable
                    ' AutoCAD rejects extended data whose application name is not registered, so
                    ' the name is registered before the XData is assigned.
                    regTbl = acTrans.GetObject(acCurDb.RegAppTableId,
                         OpenMode.ForRead)

                    Dim dn1 As String
                    If Not regTbl.Has("ISSObjekt") Then
                        regTbl.UpgradeOpen()
                        Dim regTblRcd As New RegAppTableRecord
                        regTblRcd.Name = "ISSObjekt"
                        regTbl.Add(regTblRcd)
                        acTrans.AddNewlyCreatedDBObject(regTblRcd, True)
                    End If
                    ' Diameter text is stored as passed, except that "DN 50" combined with
                    ' material "As" is stored as "DN 56". VB's And evaluates both comparisons.
                    dn1 = strdn
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        dn1 = "DN 56"
                    End If

                    ' Attach the extended data to the block reference
                    Dim d1 As Double
                    Dim d2 As Double

                    ' This is the branch offset used for the geometry, stored so the attribute
                    ' data can be read without measuring the block. With kf1 = 1 it is 7.5 and is
                    ' stored as "7.5;0".
                    d1 = 4.4 * dbOdmicanje * kf1 + 0.4 * dbOdmicanje
                    d2 = 0.0#

                    ' Sixteen slots (indices 0 to 15). Slot 0 must carry the application name, and
                    ' all later slots are strings whose positions have fixed meanings for anything
                    ' that reads this data back.
                    Dim rdbList(15) As TypedValue

                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    ' Double.ToString uses the current culture, so the decimal separator in this
                    ' "d1;d2" pair follows the system settings.
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, d1.ToString + ";" + d2.ToString), 1)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 2)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 3)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 4)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 5)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 6)
                    ' Slots 7 to 10 hold the diameter text and the module-level type, material and
                    ' profile values. Slot 12 holds the block name prefix without the layer and
                    ' diameter suffix.
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dn1), 7)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "S"), 11)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif4_"), 12)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim rb As New ResultBuffer(rdbList)

                    ' Assigning XData replaces any extended data the reference had for this
                    ' application name.
                    acBlkRef.XData = rb

                    ' The drag may leave a non-zero Z; the insertion point is flattened onto the
                    ' XY plane before the reference is saved.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    ' Just open the Block table record Model space for write
                    Dim acBlkTblRecSp As BlockTableRecord
                    ' Model space is opened for write only after the user accepts, so a cancelled
                    ' drag never touches it.
                    acBlkTblRecSp = CType(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    acBlkTblRecSp.Origin = acPt3d
                    ' The reference belongs to the drawing only after it is appended here and
                    ' registered with the transaction.
                    acBlkTblRecSp.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    ' Dispose of the transaction
                    regTbl.Dispose()
                    ' Committing here also keeps the new block definition. On the cancel path no
                    ' commit happens, so the Using block ends the transaction uncommitted and the
                    ' definition is discarded along with it.
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' The reference was never added to the database, so it is disposed directly.
                    acBlkRef.Dispose()
                End If

            Else
                ' Same flow as the new-block branch, but using the existing definition as it is,
                ' with no geometry built and only the reference and its extended data added.
                Dim blokirana As String = "ISSOsif4_REAL" & imeLejera & decDNveci.ToString
                Dim blkId1 As ObjectId = acBlkTbl(blokirana)
                Dim acBlkRef As New BlockReference(acPt3d, blkId1)
                ' As in the other branch, the drag has to set this to 1 for the reference to be
                ' kept.
                identifikator = 0


                acBlkRef.Rotation = dbRot

                ' Let the user place the block
                Dim placeblock As New insertBlock(acBlkRef)
                acDoc.Editor.Drag(placeblock)

                ' Add the new object to the block table record and the transaction

                If identifikator = 1 Then


                    '========== Create new application ========================

                    ' Add a new RegAppTable record
                    ' named "ISSObjekt"
                    ' if it does not already exist

                    Dim regTbl As RegAppTable
                    ' The name is checked again here because a definition can exist in a drawing
                    ' where "ISSObjekt" has not yet been registered.
                    regTbl = acTrans.GetObject(acCurDb.RegAppTableId,
                         OpenMode.ForRead)

                    Dim dn1 As String
                    If Not regTbl.Has("ISSObjekt") Then
                        regTbl.UpgradeOpen()
                        Dim regTblRcd As New RegAppTableRecord
                        regTblRcd.Name = "ISSObjekt"
                        regTbl.Add(regTblRcd)
                        acTrans.AddNewlyCreatedDBObject(regTblRcd, True)
                    End If
                    dn1 = strdn
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        dn1 = "DN 56"
                    End If

                    ' Attach the extended data to the block reference
                    Dim d1 As Double
                    Dim d2 As Double

                    ' The stored offset uses the current kf1, which can differ from the kf1 used
                    ' when this reused definition was first drawn.
                    d1 = 4.4 * dbOdmicanje * kf1 + 0.4 * dbOdmicanje
                    d2 = 0.0#

                    Dim rdbList(15) As TypedValue

                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, d1.ToString + ";" + d2.ToString), 1)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 2)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 3)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 4)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 5)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0" + ";" + "0"), 6)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dn1), 7)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "S"), 11)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOsif4_"), 12)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    rdbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim rb As New ResultBuffer(rdbList)

                    acBlkRef.XData = rb

                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    ' Unlike the new-block branch, this path appends to model space without
                    ' setting its Origin.
                    CType(acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    ' Dispose of the transaction
                    regTbl.Dispose()
                    ' The drag was accepted, so committing keeps the reference together with any
                    ' newly registered application name.
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' On cancel nothing was added; the transaction ends uncommitted when the Using
                    ' block exits.
                    acBlkRef.Dispose()
                End If
            End If

        End Using

    End Sub

End Module
