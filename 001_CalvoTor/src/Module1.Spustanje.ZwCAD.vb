' Places one block reference in model space after the user drags it into position, first building
' the block definition from lines and arcs when the drawing does not yet have it. The block name
' joins a fixed prefix, imeLejera and the part of strdn after its third character, and the
' geometry sizes come from the module-level values decRazlika, kf and sirinaDN. Spustanje resets
' the shared flag identifikator and hands the reference to an insertBlock jig through Editor.Drag.
' Only when the flag reads 1 afterwards does it register ISSObjekt, attach sixteen XData strings,
' set the layer from strLejer, append the reference and commit. Otherwise nothing is committed, so
' the transaction also discards a block definition created in the same call.
Imports ZwSoft.ZwCAD.GraphicsInterface
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports Zwsoft.ZwCAD
Imports Zwsoft.ZwCAD.Runtime
Imports Zwsoft.ZwCAD.Colors
Imports Zwsoft.ZwCAD.Windows
Imports Zwsoft.ZwCAD.Geometry

Partial Public Module Module1


    Sub Spustanje(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Dim bZm As String

        ' Mid from position 4 keeps everything after the first three characters: "DN 110" has
        ' length 6, so Mid(strdn, 4, 3) gives "110". With fewer than three characters the length
        ' argument is negative and Mid throws ArgumentException.
        bZm = Mid(strdn, 4, Len(strdn) - 3)

        Dim ptCenter As New Point3d(0, 0, 0)

        ' Every database change below happens in this one transaction. If Commit is not reached,
        ' disposing it at End Using rolls everything back, including a block definition created
        ' earlier in this call.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction

            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            ' Geometry is built only for a missing name, and an existing definition is reused as
            ' it stands. Changing the drawing code below therefore has no effect on drawings that
            ' already hold a block with this name.
            If Not acBlkTbl.Has("ISSOrc1_REAL" + imeLejera + "_" + bZm) Then
                ' The table was opened ForRead, and Add needs it open for write.
                acBlkTbl.UpgradeOpen()

                Dim acBlkTblRec As New BlockTableRecord
                acBlkTblRec.Name = "ISSOrc1_REAL" + imeLejera + "_" + bZm
                ' With Explodable set to False, the platform refuses to explode references to this
                ' block.
                acBlkTblRec.Explodable = False

                Dim acEntl As Line

                ' The record joins the table and the transaction before any entity is appended, so
                ' every entity lands in a block that is already database-resident.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)

                Dim p1, p2, p3, p4, p5, p6, p7, p8, p9, p10, p11, p12 As Point3d
                Dim a1, a2 As Arc

                ' No entity uses p1 itself; it only serves to derive p2. Its distance from the
                ' origin, 4.4*decRazlika*kf + 2.3*sirinaDN, reappears as the first XData number.
                ' In every PolarPoint call the second argument is a multiple of π/4 written to
                ' eight digits, and the lengths scale with either decRazlika*kf or sirinaDN.
                p1 = PolarPoint(ptCenter, 0, 4.4 * decRazlika * kf + 2.3 * sirinaDN)
                p2 = PolarPoint(p1, 4.71238898, 2.3 * sirinaDN)
                p3 = PolarPoint(p2, 1.57079633, 4.6 * sirinaDN)

                ' Each entity goes through the same steps: create it, take the current layer,
                ' color and linetype through SetDatabaseDefaults, override ColorIndex to 50,
                ' append it to the block and register it with the transaction. The lines p7–p12
                ' and p11–p13 and the arc a1 skip the override and keep the default color.
                acEntl = New Line(p2, p3)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)
                p4 = PolarPoint(p2, 3.14159265, 0.4 * decRazlika * kf)
                acEntl = New Line(p2, p4)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)
                p5 = PolarPoint(p4, 1.57079633, 0.3 * sirinaDN)
                acEntl = New Line(p4, p5)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)
                p6 = PolarPoint(p5, 3.14159265, 2 * decRazlika * kf)
                acEntl = New Line(p5, p6)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                p7 = PolarPoint(p6, 2.35619449, 0.5657 * sirinaDN)
                acEntl = New Line(p6, p7)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                p8 = PolarPoint(p3, 3.14159265, 0.4 * decRazlika * kf)
                acEntl = New Line(p3, p8)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                ' p9 comes from p8 the way p5 comes from p4, but with 4.71238898 in place of
                ' 1.57079633. No line runs from p8 to p9; the next line joins p8 back to p4.
                p9 = PolarPoint(p8, 4.71238898, 0.3 * sirinaDN)

                acEntl = New Line(p8, p4)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                p10 = PolarPoint(p9, 3.14159265, 2 * decRazlika * kf)

                acEntl = New Line(p9, p10)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                p11 = PolarPoint(p10, 3.92699082, 0.5657 * sirinaDN)

                acEntl = New Line(p10, p11)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)


                ' These two lines join the matching ends of the chains p4→p5→p6→p7 and
                ' p8→p9→p10→p11, at p6/p10 and at p7/p11.
                acEntl = New Line(p6, p10)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                acEntl = New Line(p7, p11)
                acEntl.SetDatabaseDefaults(acCurDb)
                acEntl.ColorIndex = 50
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                ' p12 and p13 sit at 1.6*sirinaDN from the origin, which is a1's radius, and use
                ' the same angle values that a1 takes as its end and start angles.
                p12 = PolarPoint(ptCenter, 4.71238898, 1.6 * sirinaDN)

                acEntl = New Line(p7, p12)
                acEntl.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                Dim p13 As Point3d
                p13 = PolarPoint(ptCenter, 1.57079633, 1.6 * sirinaDN)

                acEntl = New Line(p11, p13)
                acEntl.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acEntl)
                acTrans.AddNewlyCreatedDBObject(acEntl, True)

                ' Arc angles are radians measured counterclockwise. a1 spans π/2 to 3π/2 at radius
                ' 1.6*sirinaDN. a2, at 2.3*sirinaDN, runs from 0.767944871 to 5.51524044; these
                ' two add up to 2π, so its gap is centered on angle 0.
                a1 = New Arc(ptCenter, 1.6 * sirinaDN, 1.57079633, 4.71238898)
                a1.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(a1)
                acTrans.AddNewlyCreatedDBObject(a1, True)
                a2 = New Arc(ptCenter, 2.3 * sirinaDN, 0.767944871, 5.51524044)
                a2.SetDatabaseDefaults(acCurDb)
                a2.ColorIndex = 50
                acBlkTblRec.AppendEntity(a2)
                acTrans.AddNewlyCreatedDBObject(a2, True)

                Dim acWipeoutId As ObjectId
                ' Looking the name up right after Add returns the new record's ObjectId.
                acWipeoutId = acBlkTbl(acBlkTblRec.Name)

                Dim acBlkRef As BlockReference
                acBlkRef = New BlockReference(ptCenter, acWipeoutId)

                ' The flag is reset before the drag so that a 1 left by an earlier call cannot
                ' make this call keep the reference.
                identifikator = 0
                acBlkRef.Rotation = dbRot
                Dim ins As New insertBlock(acBlkRef)
                ' Drag returns when the user ends it. The reference's position is read back
                ' afterwards, and the result is kept only when identifikator is 1.
                acDoc.Editor.Drag(ins)

                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    ' An XData application name has to exist in the RegApp table before XData
                    ' naming it can be set on an object, so the entry is added on first use and
                    ' reused after that.
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim dn1 As String
                    dn1 = strdn
                    ' Only the stored size text changes; the block name and geometry stay the
                    ' same. For SML the mapping is 75→80, 110→100 and 160→150, and for As it is
                    ' 50→56, 75→70, 110→100 and 160→150. Any other pair keeps strdn, so "DN 110"
                    ' with As is stored as "DN 100".
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        dn1 = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        dn1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        dn1 = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        dn1 = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        dn1 = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        dn1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        dn1 = "DN 150"
                    End If

                    '   Prepare data for XData
                    Dim dDuzKan As Double
                    ' dDuzKan repeats p1's distance formula. With decRazlika*kf = 10 and sirinaDN
                    ' = 5, it is 44 + 11.5 = 55.5 and dUgao is 24 + 2 = 26, stored as "55.5;26".
                    ' Double.ToString follows the current culture, so the decimal separator can be
                    ' a comma.
                    dDuzKan = 4.4 * decRazlika * kf + 2.3 * sirinaDN
                    Dim dUgao As Double
                    dUgao = 2.4 * decRazlika * kf + 0.4 * sirinaDN

                    Dim acResBuf As ResultBuffer

                    ' Dim (15) gives sixteen slots, 0 through 15, and slot 0 must hold the
                    ' application name. The rest are ASCII strings in a fixed order: the size
                    ' pair, five "0;0" pairs, the size text, Tip_kan, Mat_kan, Pro_kan, "L90", the
                    ' prefix "ISSOrc1_", "0" and two "IssObjekt" strings.
                    Dim acTypValAr(15) As TypedValue
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "ISSObjekt"), 0)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), dDuzKan.ToString + ";" + dUgao.ToString), 1)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 2)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 3)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 4)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 5)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 6)

                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), dn1), 7)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Tip_kan), 8)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Mat_kan), 9)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Pro_kan), 10)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "L90"), 11)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "ISSOrc1_"), 12)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)

                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "IssObjekt"), 14)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "IssObjekt"), 15)

                    acResBuf = New ResultBuffer(acTypValAr)

                    acBlkRef.XData = acResBuf
                    ' Z is forced to 0, keeping whatever X and Y the drag left.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    ' SetDatabaseDefaults resets the layer to the current one, so the layer has to
                    ' be assigned after this call.
                    acBlkRef.SetDatabaseDefaults(acCurDb)
                    acBlkRef.Layer = strLejer

                    Dim acBlkTblRecMain As BlockTableRecord
                    acBlkTblRecMain = acTrans.GetObject _
                                   (acBlkTbl(BlockTableRecord.ModelSpace), _
                                    OpenMode.ForWrite)
                    ' Only this branch sets model space's Origin to (0,0,0); the reuse branch
                    ' appends without touching it.
                    acBlkTblRecMain.Origin = ptCenter
                    acBlkTblRecMain.AppendEntity(acBlkRef)

                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()

                    ' Commit is reached only on the accepted path, and it saves the new block
                    ' definition together with the reference.
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' On cancel the reference was never added to the database, so it is disposed
                    ' of directly. The uncommitted transaction then discards the new block
                    ' definition.
                    acBlkRef.Dispose()
                End If
            Else
                ' The reuse branch repeats the first branch's insert, drag, XData and append steps
                ' without rebuilding geometry. Any change to the XData layout or the size mapping
                ' has to be made in both branches for references to stay consistent.
                Dim bLok As String
                Dim acWipeoutId As ObjectId
                Dim acBlkRef As BlockReference
                bLok = "ISSOrc1_REAL" + imeLejera + "_" + bZm
                acWipeoutId = acBlkTbl(bLok)
                acBlkRef = New BlockReference(ptCenter, acWipeoutId)
                ' The flag is reset here as well, so a 1 left by an earlier call cannot make this
                ' reference stick.
                identifikator = 0
                acBlkRef.Rotation = dbRot
                Dim ins As New insertBlock(acBlkRef)
                acDoc.Editor.Drag(ins)

                If identifikator = 1 Then

                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim dn1 As String
                    dn1 = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        dn1 = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        dn1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        dn1 = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        dn1 = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        dn1 = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        dn1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        dn1 = "DN 150"
                    End If

                    '   Prepare data for XData
                    Dim dDuzKan As Double
                    dDuzKan = 4.4 * decRazlika * kf + 2.3 * sirinaDN
                    Dim dUgao As Double
                    ' Same formula as in the first branch, so existing and new definitions store
                    ' identical numbers for the same inputs.
                    dUgao = 2.4 * decRazlika * kf + 0.4 * sirinaDN

                    Dim acResBuf As ResultBuffer

                    Dim acTypValAr(15) As TypedValue
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "ISSObjekt"), 0)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), dDuzKan.ToString + ";" + dUgao.ToString), 1)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 2)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 3)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 4)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 5)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0;0"), 6)

                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), dn1), 7)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Tip_kan), 8)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Mat_kan), 9)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), Pro_kan), 10)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "L90"), 11)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "ISSOrc1_"), 12)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "0"), 13)

                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "IssObjekt"), 14)
                    acTypValAr.SetValue(New TypedValue(CInt(DxfCode.ExtendedDataAsciiString), "IssObjekt"), 15)

                    acResBuf = New ResultBuffer(acTypValAr)

                    acBlkRef.XData = acResBuf
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0)
                    acBlkRef.SetDatabaseDefaults(acCurDb)
                    acBlkRef.Layer = strLejer

                    Dim acBlkTblRecMain As BlockTableRecord
                    acBlkTblRecMain = acTrans.GetObject _
                                   (acBlkTbl(BlockTableRecord.ModelSpace), _
                                    OpenMode.ForWrite)
                    ' Here the reference is appended to model space without setting its Origin.
                    acBlkTblRecMain.AppendEntity(acBlkRef)

                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)

                    acRegAppTbl.Dispose()

                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' Disposing the reference releases it; the existing block definition is
                    ' untouched because nothing was added to the transaction.
                    acBlkRef.Dispose()
                End If
            End If
        End Using

    End Sub

End Module
