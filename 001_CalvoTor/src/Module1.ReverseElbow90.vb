' Builds a 90-degree elbow as a block definition made of two concentric quarter arcs and a set of
' colour-50 lines, then lets the user place a reference to it through a drag jig in the active
' drawing. The definition is named from imeLejera and the numeric part of the DN string, so a
' later call with the same pair reuses it instead of drawing it again. After the drag, the value
' identifikator decides the outcome. At 1 the reference gets ISSObjekt extended data, is appended
' to model space, and the transaction commits. Otherwise the reference is disposed and the
' uncommitted transaction is discarded when the Using block ends. Geometry is scaled by decRad
' together with kf and sirinaDN, which are declared outside this method.
Option Explicit On
Imports System
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Math
Imports Newtonsoft.Json
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Partial Public Module Module1

    ''' <summary>
    ''' strdn is expected in the form "DN &lt;size&gt;". decRad scales the bend radius through kf.
    ''' dbRot is the rotation, in radians, given to the reference before dragging.
    ''' </summary>
    Sub ReverseElbow90(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, imeLejera As String) 'ISSOe901

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ptIns As Point3d = New Point3d(0.0, 0.0, 0.0)

        Dim DN As String
        ' Drops the first three characters, so "DN 110" gives Mid("DN 110", 4, 3) = "110". strdn
        ' needs at least three characters, because a shorter string makes the length argument
        ' negative and Mid throws.
        DN = Mid(strdn, 4, Len(strdn) - 3)

        Dim acTrans As Transaction
        ' Every change below, including a newly built block definition, lives only in this
        ' transaction and becomes permanent only when a reference is actually placed.
        acTrans = db.TransactionManager.StartTransaction()

        Using acTrans

            'Open the block table for read 
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord
            Dim acLine As Line

            ' The name joins a fixed prefix, imeLejera and the size, so imeLejera "K1" with "DN
            ' 110" gives "ISSOe901_REALK1_110". A match skips all drawing code and goes to the
            ' reuse branch.
            If acBlkTbl.Has("ISSOe901_REAL" + imeLejera + "_" + DN) = False Then
                ' The table was opened for read and must be made writable before Add can put the
                ' new record into it.
                acBlkTbl.UpgradeOpen()
                acBlkTblRec = New BlockTableRecord
                acBlkTblRec.Name = "ISSOe901_REAL" + imeLejera + "_" + DN
                'arc
                Dim ptSred1 As Point3d
                Dim ptSred2 As Point3d
                Dim ptSred3 As Point3d
                Dim mArc1 As Arc
                Dim mArc2 As Arc

                'Prijemno grlo
                Dim ptS As Point3d = PolarPoint(ptIns, 1.57079633, 1.6 * sirinaDN)
                Dim ptS2 As Point3d = PolarPoint(ptIns, 4.71238898, 1.6 * sirinaDN)
                Dim ptG As Point3d = PolarPoint(ptS, 3.141592653, 1.6 * sirinaDN)
                'Tocka 1
                Dim ptT1 As Point3d = PolarPoint(ptG, 3.141592653, 2 * decRad * kf)
                Dim pt1 As Point3d = PolarPoint(ptT1, 1.57079633, 2 * decRad * kf)

                'Prva Luk
                mArc1 = New Arc(pt1, 2 * decRad * kf, 4.71238898, 0)
                mArc1.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(mArc1)
                ' Uses the same centre and angles with a radius larger by 3.2 * sirinaDN. With an
                ' inner radius of 20 and sirinaDN = 5, the outer radius is 36.
                mArc2 = New Arc(pt1, 2 * decRad * kf + 3.2 * sirinaDN, 4.71238898, 0)
                mArc2.SetDatabaseDefaults(db)
                acBlkTblRec.AppendEntity(mArc2)

                ' ptP1 to ptP3 walk across the full width (3.2 * sirinaDN plus the inner radius)
                ' and back. ptP2 and ptP3 land on the start points of the outer and inner arcs,
                ' which closes that end. ptSred1 sits 0.7 * sirinaDN further out as the first
                ' corner of the socket outline.
                Dim ptP1 As Point3d = PolarPoint(ptS2, 0, 1.6 * sirinaDN)
                Dim ptP2 As Point3d = PolarPoint(ptP1, 3.141592653, 3.2 * sirinaDN + 2 * decRad * kf)
                Dim ptP3 As Point3d = PolarPoint(ptP2, 1.57079633, 3.2 * sirinaDN)
                ptSred1 = PolarPoint(ptP2, 4.71238898, 0.7 * sirinaDN)


                'Prijemno grlo
                Dim ptP4 As Point3d = PolarPoint(ptSred1, 3.14159265, 0.4 * decRad * kf)
                Dim ptP5 As Point3d = PolarPoint(ptP4, 1.57079633, 0.3 * sirinaDN)
                Dim ptP6 As Point3d = PolarPoint(ptP5, 3.14159265, 2 * decRad * kf)

                'Gornje grlo
                ptSred2 = PolarPoint(ptP6, 2.35619449, 0.5657 * sirinaDN)
                Dim ptP7 As Point3d = PolarPoint(ptP3, 1.57079633, 0.7 * sirinaDN)
                Dim ptP8 As Point3d = PolarPoint(ptP7, 3.14159265, 0.4 * decRad * kf)
                Dim ptP9 As Point3d = PolarPoint(ptP8, 4.71238898, 0.3 * sirinaDN)
                Dim ptP10 As Point3d = PolarPoint(ptP9, 3.14159265, 2 * decRad * kf)
                ptSred3 = PolarPoint(ptP10, 3.92699082, 0.5657 * sirinaDN)

                ' Luk iz sredine
                acLine = New Line(ptSred1, ptP7)
                acLine.SetDatabaseDefaults(db)
                ' The colour is set explicitly on each line, so it does not follow the layer of
                ' the reference. The arcs keep the database defaults.
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptSred1, ptP4)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptP7, ptP8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptP8, ptP4)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptP5, ptP6)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptP9, ptP10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptP6, ptP10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptP10, ptSred3)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptP6, ptSred2)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptSred2, ptSred3)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                'Dno
                Dim ptDT1 As Point3d = PolarPoint(ptG, 1.57079633, 2 * decRad * kf)
                Dim ptDP1 As Point3d = PolarPoint(ptP1, 1.57079633, 3.2 * sirinaDN + 2 * decRad * kf)
                Dim ptDP2 As Point3d = PolarPoint(ptDT1, 2.35619449, 0.5657 * sirinaDN)
                Dim ptDP3 As Point3d = PolarPoint(ptDP2, 1.57079633, 2 * decRad * kf)
                Dim ptDP4 As Point3d = PolarPoint(ptDP3, 3.14159265, 0.3 * sirinaDN)
                Dim ptDP5 As Point3d = PolarPoint(ptDP4, 1.57079633, 0.4 * decRad * kf)

                ' Diagonals at 45° and 135° chamfer the corners. ptDP3 to ptDP9 repeat the stepped
                ' socket profile, turned by 90° against the ptP4 to ptP10 profile.
                Dim ptDP6 As Point3d = PolarPoint(ptDP1, 0.78539816, 0.5657 * sirinaDN)
                Dim ptDP7 As Point3d = PolarPoint(ptDP6, 1.57079633, 2 * decRad * kf)
                Dim ptDP8 As Point3d = PolarPoint(ptDP7, 0, 0.3 * sirinaDN)
                Dim ptDP9 As Point3d = PolarPoint(ptDP8, 1.57079633, 0.4 * decRad * kf)

                ' Closes this end between the two arc end points.
                acLine = New Line(ptDP1, ptDT1)  'Zadnje grlo
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptDP6, ptDP2)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptDT1, ptDP2)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptDP1, ptDP6)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(ptDP2, ptDP3)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptDP6, ptDP7)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptDP4, ptDP8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptDP4, ptDP5)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptDP8, ptDP9)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(ptDP5, ptDP9)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' Keeps placed references from being broken back into loose arcs and lines.
                acBlkTblRec.Explodable = False

                ' The record must be in the table and registered with the transaction before its
                ' ObjectId can back a BlockReference. The reference starts at the origin, and its
                ' final place comes from the drag.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                Dim objectId_1 As ObjectId = acBlkTbl.Item(acBlkTblRec.Name)
                Dim acBlkRef As BlockReference = New BlockReference(ptIns, objectId_1)

                'PROVERKA za scale
                identifikator = 0 'vo slucaj da ne napravi pogolem fitting od pokolem tipiziran
                acBlkRef.Rotation = dbRot
                Dim jig As insertBlock = New insertBlock(acBlkRef)
                ' The result of Drag is not checked here; only identifikator decides what follows.
                doc.Editor.Drag(jig)

                'upis na xdata vo blokot

                If identifikator = 1 Then 'dokolku bidejki ne moze vrakjanje na arrow na podpognato pogolemo carape,dokolku se napravi lagani redukcii
                    Dim acRegAppTbl As RegAppTable
                    ' A RegApp name must exist in this table before XData using it is assigned,
                    ' otherwise AutoCAD rejects the XData.
                    acRegAppTbl = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    Dim accRegName As String
                    accRegName = "ISSObjekt"

                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord
                        acRegAppTblRec.Name = accRegName
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    ' The stored size name differs from strdn only for the listed pairs of size
                    ' and Mat_kan. For example, "DN 110" with either "SML" or "As" becomes "DN
                    ' 100", while any other pair keeps strdn unchanged.
                    Dim ImeSoblekaISO As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then ImeSoblekaISO = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then ImeSoblekaISO = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then ImeSoblekaISO = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then ImeSoblekaISO = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then ImeSoblekaISO = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then ImeSoblekaISO = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then ImeSoblekaISO = "DN 150"

                    ' With decRazlika = 1, kf = 10 and sirinaDN = 5, X = 44 + 10 = 54 and Y = 24 +
                    ' 2 = 26, stored as "54;26". ToString follows the current culture, so the
                    ' decimal separator can differ between machines.
                    Dim dblFinX As Double = 4.4 * decRazlika * kf + 2 * sirinaDN
                    Dim dblFinY As Double = 2.4 * decRazlika * kf + 0.4 * sirinaDN

                    ' Sixteen slots, indices 0 to 15. All are filled because the ResultBuffer is
                    ' built from the whole array.
                    Dim rbData As TypedValue() = New TypedValue(15) {}
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    ' Slots 1 and 6 carry the same "X;Y" pair and slots 2 to 5 a zero pair. Code
                    ' reading this XData depends on these positions.
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dblFinX.ToString + ";" + dblFinY.ToString), 1)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dblFinX.ToString + ";" + dblFinY.ToString), 6)
                    ' Slots 7 to 10 hold the size name and the Tip_kan, Mat_kan and Pro_kan
                    ' strings. Slots 11 to 15 are fixed markers.
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ImeSoblekaISO), 7)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe901_"), 12)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim rb As ResultBuffer = New ResultBuffer(rbData)
                    acBlkRef.XData = rb

                    ' Flattens the reference onto Z = 0 while keeping the X and Y chosen during
                    ' the drag.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    Dim modelSpace As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch sets the model space Origin to the insertion point.
                    modelSpace.Origin = ptIns 'PRIVREMENO
                    ' After this append the database owns the reference, so it is not disposed by
                    ' hand.
                    modelSpace.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                    acRegAppTbl.Dispose()
                    ' Commit makes the block definition, any new RegApp record and the reference
                    ' permanent together. Exit Sub then returns at once.
                    acTrans.Commit()
                    acTrans.Dispose()

                    Exit Sub
                Else
                    ' The reference was never added to the database, so it is disposed directly.
                    ' No commit follows, so leaving the Using block aborts the transaction and
                    ' drops the new block definition as well, and the next call builds it again.
                    acBlkRef.Dispose()
                End If

            Else 'Ako blokot veke postoi vo konkretniot crtez
                ' The definition already exists, so only a new reference is placed. The steps
                ' below mirror the creation branch.
                Dim objectId_1 As ObjectId = acBlkTbl.Item("ISSOe901_REAL" + imeLejera + "_" + DN)
                Dim acBlkRef As BlockReference = New BlockReference(ptIns, objectId_1)

                'PROVERKA za scale
                identifikator = 0 'vo slucaj da ne napravi pogolem fitting od pokolem tipiziran
                acBlkRef.Rotation = dbRot
                Dim jig As insertBlock = New insertBlock(acBlkRef)
                doc.Editor.Drag(jig)

                'upis na xdata vo blokot
                If identifikator = 1 Then 'dokolku bidejki ne moze vrakjanje na arrow na podpognato pogolemo carape,dokolku se napravi lagani redukcii
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    Dim accRegName As String
                    accRegName = "ISSObjekt"

                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord
                        acRegAppTblRec.Name = accRegName
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim ImeSoblekaISO As String = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then ImeSoblekaISO = "DN 80"
                    If strdn = "DN 110" And Mat_kan = "SML" Then ImeSoblekaISO = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "SML" Then ImeSoblekaISO = "DN 150"

                    If strdn = "DN 50" And Mat_kan = "As" Then ImeSoblekaISO = "DN 56"
                    If strdn = "DN 75" And Mat_kan = "As" Then ImeSoblekaISO = "DN 70"
                    If strdn = "DN 110" And Mat_kan = "As" Then ImeSoblekaISO = "DN 100"
                    If strdn = "DN 160" And Mat_kan = "As" Then ImeSoblekaISO = "DN 150"

                    Dim dblFinX As Double = 4.4 * decRazlika * kf + 2 * sirinaDN
                    Dim dblFinY As Double = 2.4 * decRazlika * kf + 0.4 * sirinaDN

                    Dim rbData As TypedValue() = New TypedValue(15) {}
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dblFinX.ToString + ";" + dblFinY.ToString), 1)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dblFinX.ToString + ";" + dblFinY.ToString), 6)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, ImeSoblekaISO), 7)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe901_"), 12)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    rbData.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                    Dim rb As ResultBuffer = New ResultBuffer(rbData)
                    acBlkRef.XData = rb


                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)

                    Dim modelSpace As BlockTableRecord = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    modelSpace.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                    acRegAppTbl.Dispose()
                    ' Only here is anything kept in this branch: the reference, its XData and
                    ' possibly a new RegApp record.
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' Cancel path: the reference is disposed and the aborted transaction leaves
                    ' the drawing unchanged.
                    acBlkRef.Dispose()
                End If
            End If
        End Using
    End Sub

End Module
