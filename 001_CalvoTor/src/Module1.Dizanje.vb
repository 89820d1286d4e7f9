' Inserts a block into model space of the active drawing interactively. Dizanje first makes sure a
' block definition exists for the given imeLejera and size label, building it from circles and
' lines scaled by module-level values. It then creates a reference at the origin with the
' requested rotation and lets the user drag it with the insertBlock jig. Only when the drag leaves
' the shared identifikator flag at 1 does it register the ISSObjekt application, attach sixteen
' extended-data strings and commit. Both branches, new definition and existing definition, run the
' same drag-and-tag sequence.
Imports System.Data.OleDb
Imports System.Runtime.Remoting.Contexts
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Internal.Utils

Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports r = Autodesk.AutoCAD.Runtime
Imports g = Autodesk.AutoCAD.Geometry
Imports ap = Autodesk.AutoCAD.ApplicationServices
Imports ac = Autodesk.AutoCAD.ApplicationServices.Application
Imports db = Autodesk.AutoCAD.DatabaseServices
Imports ed = Autodesk.AutoCAD.EditorInput
Imports Newtonsoft.Json


Partial Public Module Module1
    ''' <summary>
    ''' strdn is a size label such as "DN 110", and dbRot becomes the reference's rotation before
    ''' dragging. The module-level sirinaDN, decRazlika, kf, Mat_kan, Tip_kan and Pro_kan must hold
    ''' current values before the call, since the geometry and the extended data are taken from
    ''' them.
    ''' </summary>
    Public Sub Dizanje(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        Dim acCurDb As Database
        Dim acDoc As Document
        Dim LokalnaT As Point3d
        acDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acCurDb = acDoc.Database
        LokalnaT = New Point3d(0, 0, 0)
        Dim strOznakaDN As String
        ' Drops the first three characters, so "DN 110" gives "110", which becomes part of the
        ' block name. A strdn shorter than three characters makes the length negative, and Mid
        ' then raises an ArgumentException.
        strOznakaDN = Mid(strdn, 4, Len(strdn) - 3)
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Otvaranje BlockTable-a za čitanje
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            ' Kontrola, ako element postoji
            If acBlkTbl.Has("ISSOdiz_REAL" + imeLejera + "_" + strOznakaDN) = False Then
                ' BlockTable otvaramo za upisivanje
                acBlkTbl.UpgradeOpen()
                ' Kreiranje zapisa bloka tabele (BlockTableRecord)
                Dim acBlkTblRec As New BlockTableRecord()
                ' The name joins imeLejera and the trimmed size, so imeLejera "A" with "DN 110"
                ' gives "ISSOdiz_REALA_110". Each pair gets its own definition, and later calls
                ' with the same pair reuse it through the Else branch.
                acBlkTblRec.Name = "ISSOdiz_REAL" + imeLejera + "_" + strOznakaDN
                ' Kreiranje linijh (Line) i upisivanje u objekt BlockTableRecord 
                ' promjenjiva acBlkTblRec na dizalici 1.6*sirinaDN
                Dim acCirc1 As New Circle()
                ' SetDatabaseDefaults runs before ColorIndex is set, so the explicit colour 50
                ' replaces the database default rather than being overwritten by it.
                acCirc1.SetDatabaseDefaults(acCurDb)
                acCirc1.Center = LokalnaT
                ' Both circles are centred on the block's base point, so their radii scale
                ' directly with sirinaDN; with sirinaDN = 10 they are 16 and 23.
                acCirc1.Radius = 1.6 * sirinaDN
                acCirc1.ColorIndex = 50
                acBlkTblRec.AppendEntity(acCirc1)
                ' promjenjiva acBlkTblRec na dizalici 2.3*sirinaDN
                Dim acCirc2 As New Circle()
                acCirc2.SetDatabaseDefaults(acCurDb)
                acCirc2.Center = LokalnaT
                acCirc2.Radius = 2.3 * sirinaDN
                acCirc2.ColorIndex = 50
                acBlkTblRec.AppendEntity(acCirc2)
                ' promjenjiva
                Dim t1, t2, t3, t4, t5, t6, t7, t8, t9, t10, t11, t12, t13 As Point3d
                ' Each point comes from PolarPoint with a base point, an angle value and a
                ' distance. t1 and t2 are taken at the outer circle's radius, 2.3*sirinaDN, from
                ' the base point. From t4 on, every point is chained off an earlier one, so
                ' changing one distance shifts every point derived after it.
                t1 = PolarPoint(LokalnaT, 2.37364778, 2.3 * sirinaDN)
                t2 = PolarPoint(LokalnaT, 3.90953752, 2.3 * sirinaDN)
                ' t3's distance from the base point, 4.4*decRazlika*kf + 2.7*sirinaDN, is the same
                ' expression later stored as visina in the extended data, so the two must be
                ' changed together.
                t3 = PolarPoint(LokalnaT, 3.14159265, 4.4 * decRazlika * kf + 2.7 * sirinaDN)
                t4 = PolarPoint(t3, 4.71238898, 1.6 * sirinaDN)
                t5 = PolarPoint(t4, 1.57079633, 3.2 * sirinaDN)
                t6 = PolarPoint(t4, 5.49778714, 0.5657 * sirinaDN)
                t7 = PolarPoint(t6, 0, 2 * decRazlika * kf)
                t8 = PolarPoint(t7, 4.71238898, 0.3 * sirinaDN)
                t9 = PolarPoint(t8, 0, 0.4 * decRazlika * kf)
                t10 = PolarPoint(t5, 0.78539816, 0.5657 * sirinaDN)
                t11 = PolarPoint(t10, 0, 2 * decRazlika * kf)
                t12 = PolarPoint(t11, 1.57079633, 0.3 * sirinaDN)
                t13 = PolarPoint(t12, 0, 0.4 * decRazlika * kf)
                ' The coloured lines follow two point chains: t4-t5-t10-t11-t12-t13 and
                ' t4-t6-t7-t8-t9.
                Dim acLine As Line = New Line(t4, t5)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t4, t6)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t6, t7)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t7, t8)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t8, t9)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t5, t10)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t10, t11)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t11, t12)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t12, t13)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)

                ' Three cross-links tie the chains together at t8-t12, t6-t10 and t9-t13, giving
                ' twelve colour-50 lines in all.
                acLine = New Line(t8, t12)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t6, t10)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                acLine = New Line(t9, t13)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.ColorIndex = 50
                acBlkTblRec.AppendEntity(acLine)
                Dim t14_1, t14_2 As Point3d
                ' t14_1 and t14_2 are offset 0.7*sirinaDN from the chain ends t13 and t9. The two
                ' lines drawn from them to t1 and t2 join the chains to the outer circle.
                t14_1 = PolarPoint(t13, 4.71238898, 0.7 * sirinaDN)
                t14_2 = PolarPoint(t9, 1.57079633, 0.7 * sirinaDN)
                ' These two lines get no ColorIndex, so they keep the colour that
                ' SetDatabaseDefaults assigns instead of colour 50.
                acLine = New Line(t14_1, t1)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)

                acLine = New Line(t14_2, t2)
                acLine.SetDatabaseDefaults(acCurDb)
                acBlkTblRec.AppendEntity(acLine)
                ' postavljamo svojstvo Explodable na false jer u svojstvima 
                ' tog objekta BlockTableRecord svojstvo Explodable preuzima istu vrijednost
                acBlkTblRec.Explodable = False
                ' The definition must be added to the table and to the transaction before a
                ' reference uses it, because acBlkTbl.Item below looks it up by name.
                acBlkTbl.Add(acBlkTblRec)
                acTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                ' Kreiranje objekta BlockReference umetanjem definisanog bloka
                Dim acObjId As ObjectId = acBlkTbl.Item(acBlkTblRec.Name)
                ' The reference starts at the base point. Its final position comes from the drag,
                ' and later only its X and Y are kept.
                Dim acBlkRef As BlockReference = New BlockReference(LokalnaT,
                                                                acObjId)
                ' identifikator is shared module state. It is reset here so that a value left over
                ' from an earlier call cannot make this drag look accepted.
                identifikator = 0
                ' Vrsi azuriranje rotacije samo dinamicki blok
                acBlkRef.Rotation = dbRot
                ' Editor.Drag runs the insertBlock jig on this reference. Its PromptResult is not
                ' read, so whether the drag was accepted is judged only by identifikator.
                Dim posmatraneTacke As New insertBlock(acBlkRef)
                ' Ovo je metoda klase Editor koja vrsi dinamicko kreiranje objekata
                acDoc.Editor.Drag(posmatraneTacke)
                ' Only identifikator = 1 leads to writing. Any other value disposes the reference
                ' and leaves the transaction uncommitted, so End Using aborts it and the newly
                ' built block definition is rolled back as well.
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId,
                                             OpenMode.ForRead)
                    ' Extended data can only be attached under a registered application name, so
                    ' ISSObjekt is added to the RegAppTable the first time it is needed.
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord()
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    ' strOznakaDN is reset to the full label and then remapped by material. With
                    ' Mat_kan "SML", DN 75/110/160 become DN 80/100/150; with "As", DN
                    ' 50/75/110/160 become DN 56/70/100/150. Any other combination, such as "DN
                    ' 200", keeps strdn unchanged. The block name built earlier still uses the
                    ' trimmed original size.
                    strOznakaDN = strdn
                    If (strdn = "DN 75" And Mat_kan = "SML") Then
                        strOznakaDN = "DN 80"
                    End If
                    If (strdn = "DN 110" And Mat_kan = "SML") Then
                        strOznakaDN = "DN 100"
                    End If
                    If (strdn = "DN 160" And Mat_kan = "SML") Then
                        strOznakaDN = "DN 150"
                    End If
                    If (strdn = "DN 50" And Mat_kan = "As") Then
                        strOznakaDN = "DN 56"
                    End If
                    If (strdn = "DN 75" And Mat_kan = "As") Then
                        strOznakaDN = "DN 70"
                    End If
                    If (strdn = "DN 110" And Mat_kan = "As") Then
                        strOznakaDN = "DN 100"
                    End If
                    If (strdn = "DN 160" And Mat_kan = "As") Then
                        strOznakaDN = "DN 150"
                    End If
                    Dim visina, sirina As Double
                    ' visina and sirina scale like the drawn geometry. For example, decRazlika*kf
                    ' = 1 and sirinaDN = 10 give visina 4.4 + 27 = 31.4 and sirina 2.4 + 4 = 6.4.
                    visina = 4.4 * decRazlika * kf + 2.7 * sirinaDN
                    sirina = 2.4 * decRazlika * kf + 0.4 * sirinaDN
                    ' Kreiranje ekstenzije
                    Dim acDT(15) As TypedValue
                    ' The array holds sixteen entries, indices 0 to 15. Entry 0 must be the
                    ' registered application name, and the order of the rest forms the record
                    ' layout, so inserting an entry shifts every later index.
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    ' ToString follows the current culture, so the example above is stored as
                    ' "31.4;6.4", or as "31,4;6,4" where the decimal separator is a comma.
                    ' Anything parsing this field must allow for that.
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, visina.ToString + ";" + sirina.ToString), 1)
                    ' Entries 2 to 6 are fixed "0;0" pairs in the same separator format as entry
                    ' 1.
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    ' Entry 7 is the remapped size label, and entries 8 to 10 hold the
                    ' module-level Tip_kan, Mat_kan and Pro_kan.
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strOznakaDN), 7)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOdiz_"), 12)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rbExt As New ResultBuffer(acDT)
                    acBlkRef.XData = rbExt
                    ' Z is forced to 0 whatever the drag produced, which keeps the reference in
                    ' the XY plane.
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0.0)
                    Dim acBlkTblRecmspace As BlockTableRecord
                    acBlkTblRecmspace = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Only this branch sets the model-space record's Origin to the base point; the
                    ' Else branch appends without touching it.
                    acBlkTblRecmspace.Origin = LokalnaT
                    acBlkTblRecmspace.AppendEntity(acBlkRef)
                    ' The reference must be appended to model space and registered with the
                    ' transaction before Commit, or it is not saved.
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                    acRegAppTbl.Dispose()
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    acBlkRef.Dispose()
                End If
            Else
                Dim ime_bloka As String
                ' The existing definition is found under the same name as in the Then branch, so
                ' its geometry is not rebuilt. Any change to the drawing code therefore only
                ' affects names not yet present in the drawing.
                ime_bloka = "ISSOdiz_REAL" + imeLejera + "_" + strOznakaDN
                Dim acObjId As ObjectId = acBlkTbl.Item(ime_bloka)
                Dim acBlkRef As BlockReference = New BlockReference(LokalnaT,
                                                        acObjId)
                ' From here the flow repeats the Then branch: reset identifikator, rotate, drag,
                ' and write only when identifikator = 1.
                identifikator = 0
                ' Vrsi azuriranje rotacije samo dinamicki blok
                acBlkRef.Rotation = dbRot
                Dim posmatraneTacke As New insertBlock(acBlkRef)
                ' Ovo je metoda klase Editor koja vrsi dinamicko kreiranje objekata
                acDoc.Editor.Drag(posmatraneTacke)
                If identifikator = 1 Then
                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId,
                                             OpenMode.ForRead)
                    If acRegAppTbl.Has("ISSObjekt") = False Then
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As New RegAppTableRecord()
                        acRegAppTblRec.Name = "ISSObjekt"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If
                    ' Same material remapping as in the Then branch, so any change to one copy
                    ' must be made in the other.
                    strOznakaDN = strdn
                    If (strdn = "DN 75" And Mat_kan = "SML") Then
                        strOznakaDN = "DN 80"
                    End If
                    If (strdn = "DN 110" And Mat_kan = "SML") Then
                        strOznakaDN = "DN 100"
                    End If
                    If (strdn = "DN 160" And Mat_kan = "SML") Then
                        strOznakaDN = "DN 150"
                    End If
                    If (strdn = "DN 50" And Mat_kan = "As") Then
                        strOznakaDN = "DN 56"
                    End If
                    If (strdn = "DN 75" And Mat_kan = "As") Then
                        strOznakaDN = "DN 70"
                    End If
                    If (strdn = "DN 110" And Mat_kan = "As") Then
                        strOznakaDN = "DN 100"
                    End If
                    If (strdn = "DN 160" And Mat_kan = "As") Then
                        strOznakaDN = "DN 150"
                    End If
                    Dim visina, sirina As Double
                    ' Same visina and sirina expressions as in the Then branch, which must stay
                    ' consistent with the t3 distance used when the definition was built.
                    visina = 4.4 * decRazlika * kf + 2.7 * sirinaDN
                    sirina = 2.4 * decRazlika * kf + 0.4 * sirinaDN
                    ' Kreiranje ekstenzije
                    Dim acDT(15) As TypedValue
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, visina.ToString + ";" + sirina.ToString), 1)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strOznakaDN), 7)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L90"), 11)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOdiz_"), 12)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    acDT.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rbExt As New ResultBuffer(acDT)
                    acBlkRef.XData = rbExt
                    acBlkRef.Position = New Point3d(acBlkRef.Position.X, acBlkRef.Position.Y, 0.0)
                    Dim acBlkTblRecmspace As BlockTableRecord
                    acBlkTblRecmspace = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' The reference is appended to model space here without setting the
                    ' model-space record's Origin.
                    acBlkTblRecmspace.AppendEntity(acBlkRef)
                    acTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                    acRegAppTbl.Dispose()
                    acTrans.Commit()
                    acTrans.Dispose()
                Else
                    ' When the drag is not accepted, the unused reference is disposed and the
                    ' transaction is never committed, so this branch writes nothing.
                    acBlkRef.Dispose()
                End If
            End If
        End Using
    End Sub
End Module
