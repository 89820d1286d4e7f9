' Builds a named block definition from straight line segments, unless one with that name already
' exists, and then lets the user place a reference to it by dragging. The segment lengths scale
' with the module-level sirinaDN, decRad and kf. Everything happens in one transaction. The
' definition, if new, is added first, and a BlockReference is dragged with the insertBlock jig.
' Only when the module-level identifikator equals 1 after the drag does the reference get XData
' and go into model space, and only then is the transaction committed. The XData joins seven
' fields from ISSdllv17.racunanje_REVelbow45_S with a material-adjusted size label and the
' module-level Tip_kan, Mat_kan and Pro_kan, so those values must be set before the call.
Imports System
Imports System.Windows.Forms

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

Partial Public Module Module1

    ''' <summary>
    ''' strdn is a size label such as "DN 110", and imeLejera becomes part of the block name. dbRot
    ''' is applied as BlockReference.Rotation, which AutoCAD reads in radians.
    ''' </summary>
    Sub ReverseElbow45(strdn As String, decRad As Decimal, dbRot As Double, strTocka As String, imeLejera As String)
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Dim ptIns As New Point3d(0.0, 0.0, 0)
        ' Keeps everything from the fourth character on, so "DN 110" (length 6) gives Mid(s, 4, 3)
        ' = "110". A shorter label without a three-character prefix such as "DN " would yield a
        ' wrong or empty suffix.
        Dim dnSuffix As String = Mid(strdn, 4, Len(strdn) - 3)

        ' The definition, the RegApp record and the reference are all created in this one
        ' transaction. It is committed only after a successful drag, so if it is left uncommitted,
        ' disposing it at End Using rolls all of them back.
        Using myT As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = DirectCast(myT.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)

            ' The name depends only on imeLejera and the size suffix, not on decRad, kf or
            ' sirinaDN. An existing definition is therefore reused unchanged by the Else branch,
            ' even if those values differ now.
            If Not (bt.Has("ISSOe451_REAL" & imeLejera & "_" & dnSuffix)) Then
                ' The table was opened for read, and it must be upgraded to write before bt.Add
                ' can insert the new record.
                bt.UpgradeOpen()

                Dim btRecord As New BlockTableRecord
                btRecord.Name = "ISSOe451_REAL" & imeLejera & "_" & dnSuffix


                ' Points are chained: each one comes from an earlier point through PolarPoint,
                ' with an angle in radians and a distance. All angles used are multiples of π/4
                ' (0, π/4, π/2, 3π/4, π, 5π/4, 3π/2, 7π/4). For example, with sirinaDN = 10, these
                ' first two calls both use distance 16, one at π/2 and one at 3π/2 from the
                ' origin.
                Dim ptInt_44 As Point3d = PolarPoint(ptIns, 1.57079633, 1.6 * sirinaDN)
                Dim ptInt_45_2 As Point3d = PolarPoint(ptIns, 4.71238898, 1.6 * sirinaDN)
                Dim ptInt_44_2 As Point3d = PolarPoint(ptInt_44, 3.14159265, 0.6627 * sirinaDN)
                Dim ptInt_45_3 As Point3d = PolarPoint(ptInt_45_2, 0, 0.6627 * sirinaDN)
                ' The 2*decRad*kf length sets the straight run between ptInt_44_2 and ptInt_44_3.
                ' With decRad = 50 and kf = 0.1, that run is 10 drawing units.
                Dim ptInt_44_3 As Point3d = PolarPoint(ptInt_44_2, 3.14159265, 2 * decRad * kf)

                ' Lines without an explicit ColorIndex keep the colour set by SetDatabaseDefaults.
                ' The detail lines further down are given ACI colour 50 explicitly.
                Dim lnSegment34 As New Line(ptInt_44_2, ptInt_44_3)
                lnSegment34.SetDatabaseDefaults(db)
                btRecord.AppendEntity(lnSegment34)


                ' ptInt_45_4 lies 3.2*sirinaDN from ptInt_44_3 at 3π/2, which is the same total as
                ' the 1.6 + 1.6 that separates ptInt_44 from ptInt_45_2.
                Dim ptInt_45_4 As Point3d = PolarPoint(ptInt_44_3, 4.71238898, 3.2 * sirinaDN)
                Dim lnSegment31_1 As New Line(ptInt_45_3, ptInt_45_4)
                lnSegment31_1.SetDatabaseDefaults(db)
                btRecord.AppendEntity(lnSegment31_1)


                ' These points form the detail around ptInt_44_3 and ptInt_45_4. It uses
                ' 0.7*sirinaDN and 0.3*sirinaDN steps at π/2 and 3π/2, steps of 0.4*decRad*kf and
                ' 2*decRad*kf at π, and two 0.5657*sirinaDN runs at 3π/4 and 5π/4.
                Dim ptInt_45_5 As Point3d = PolarPoint(ptInt_45_4, 4.71238898, 0.7 * sirinaDN)
                Dim ptInt_45_6 As Point3d = PolarPoint(ptInt_45_5, 3.14159265, 0.4 * decRad * kf)
                Dim ptInt_45_7 As Point3d = PolarPoint(ptInt_45_6, 1.57079633, 0.3 * sirinaDN)
                Dim ptInt_44_4 As Point3d = PolarPoint(ptInt_45_7, 3.14159265, 2 * decRad * kf)
                Dim ptInt_44_5 As Point3d = PolarPoint(ptInt_44_4, 2.35619449, 0.5657 * sirinaDN)
                Dim ptInt_44_6 As Point3d = PolarPoint(ptInt_44_3, 1.57079633, 0.7 * sirinaDN)
                Dim ptInt_44_7 As Point3d = PolarPoint(ptInt_44_6, 3.14159265, 0.4 * decRad * kf)
                Dim ptInt_44_8 As Point3d = PolarPoint(ptInt_44_7, 4.71238898, 0.3 * sirinaDN)
                Dim ptInt_44_9 As Point3d = PolarPoint(ptInt_44_8, 3.14159265, 2 * decRad * kf)
                Dim ptInt_44_10 As Point3d = PolarPoint(ptInt_44_9, 3.92699082, 0.5657 * sirinaDN)

                ' These colour-50 lines connect the points just computed. AppendEntity only adds
                ' each line to btRecord, which is not in the database until bt.Add.
                Dim lnSegment34_1 As New Line(ptInt_45_5, ptInt_44_6)
                lnSegment34_1.SetDatabaseDefaults(db)
                lnSegment34_1.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_1)
                Dim lnSegment34_2 As New Line(ptInt_45_5, ptInt_45_6)
                lnSegment34_2.SetDatabaseDefaults(db)
                lnSegment34_2.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_2)
                Dim lnSegment34_3 As New Line(ptInt_44_6, ptInt_44_7)
                lnSegment34_3.SetDatabaseDefaults(db)
                lnSegment34_3.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_3)
                Dim lnSegment34_4 As New Line(ptInt_44_7, ptInt_45_6)
                lnSegment34_4.SetDatabaseDefaults(db)
                lnSegment34_4.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_4)

                Dim lnSegment34_5 As New Line(ptInt_45_7, ptInt_44_4)
                lnSegment34_5.SetDatabaseDefaults(db)
                lnSegment34_5.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_5)
                Dim lnSegment34_6 As New Line(ptInt_44_8, ptInt_44_9)
                lnSegment34_6.SetDatabaseDefaults(db)
                lnSegment34_6.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_6)
                Dim lnSegment34_7 As New Line(ptInt_44_4, ptInt_44_9)
                lnSegment34_7.SetDatabaseDefaults(db)
                lnSegment34_7.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_7)
                Dim lnSegment34_8 As New Line(ptInt_44_9, ptInt_44_10)
                lnSegment34_8.SetDatabaseDefaults(db)
                lnSegment34_8.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_8)
                Dim lnSegment34_9 As New Line(ptInt_44_4, ptInt_44_5)
                lnSegment34_9.SetDatabaseDefaults(db)
                lnSegment34_9.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_9)
                Dim lnSegment34_19 As New Line(ptInt_44_5, ptInt_44_10)
                lnSegment34_19.SetDatabaseDefaults(db)
                lnSegment34_19.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_19)

                ' A second detail starts from ptInt_44_2 in the π/4 direction. Lengths along π/4
                ' use decRad*kf, while the cross offsets at 7π/4, π/2 and 3π/4 use sirinaDN.
                Dim ptInt_45_8 As Point3d = PolarPoint(ptInt_44_2, 0.78539816, 2 * decRad * kf)
                Dim lnSegment31_2 As New Line(ptInt_44_2, ptInt_45_8)
                lnSegment31_2.SetDatabaseDefaults(db)
                btRecord.AppendEntity(lnSegment31_2)
                ' ptInt_45_9 is 3.2*sirinaDN from ptInt_45_8 at 7π/4. The following line joins it
                ' to ptInt_45_3, the point reached earlier from the origin side.
                Dim ptInt_45_9 As Point3d = PolarPoint(ptInt_45_8, 5.49778714, 3.2 * sirinaDN)
                Dim lnSegment21_1 As New Line(ptInt_45_3, ptInt_45_9)
                lnSegment21_1.SetDatabaseDefaults(db)
                btRecord.AppendEntity(lnSegment21_1)

                ' Two parallel chains leave ptInt_45_9 and ptInt_45_8, each stepping
                ' 0.5657*sirinaDN, then 2*decRad*kf at π/4, then 0.3*sirinaDN across, then
                ' 0.4*decRad*kf at π/4.
                Dim ptInt_45_10 As Point3d = PolarPoint(ptInt_45_9, 0, 0.5657 * sirinaDN)
                Dim ptInt_45_11 As Point3d = PolarPoint(ptInt_45_10, 0.78539816, 2 * decRad * kf)
                Dim ptInt_45_12 As Point3d = PolarPoint(ptInt_45_11, 5.49778714, 0.3 * sirinaDN)
                Dim ptInt_45_13 As Point3d = PolarPoint(ptInt_45_12, 0.78539816, 0.4 * decRad * kf)
                Dim ptInt_45_14 As Point3d = PolarPoint(ptInt_45_8, 1.57079633, 0.5657 * sirinaDN)
                Dim ptInt_45_15 As Point3d = PolarPoint(ptInt_45_14, 0.78539816, 2 * decRad * kf)
                Dim ptInt_45_16 As Point3d = PolarPoint(ptInt_45_15, 2.35619449, 0.3 * sirinaDN)
                Dim ptInt_45_17 As Point3d = PolarPoint(ptInt_45_16, 0.78539816, 0.4 * decRad * kf)

                ' The ten colour-50 lines below link the two chains into the second detail.
                Dim lnSegment34_10 As New Line(ptInt_45_9, ptInt_45_8)
                lnSegment34_10.SetDatabaseDefaults(db)
                lnSegment34_10.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_10)
                Dim lnSegment34_11 As New Line(ptInt_45_9, ptInt_45_10)
                lnSegment34_11.SetDatabaseDefaults(db)
                lnSegment34_11.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_11)
                Dim lnSegment34_12 As New Line(ptInt_45_8, ptInt_45_14)
                lnSegment34_12.SetDatabaseDefaults(db)
                lnSegment34_12.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_12)
                Dim lnSegment34_00 As New Line(ptInt_45_10, ptInt_45_14)
                lnSegment34_00.SetDatabaseDefaults(db)
                lnSegment34_00.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_00)
                Dim lnSegment34_13 As New Line(ptInt_45_10, ptInt_45_11)
                lnSegment34_13.SetDatabaseDefaults(db)
                lnSegment34_13.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_13)
                Dim lnSegment34_14 As New Line(ptInt_45_14, ptInt_45_15)
                lnSegment34_14.SetDatabaseDefaults(db)
                lnSegment34_14.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_14)
                Dim lnSegment34_15 As New Line(ptInt_45_12, ptInt_45_16)
                lnSegment34_15.SetDatabaseDefaults(db)
                lnSegment34_15.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_15)
                Dim lnSegment34_16 As New Line(ptInt_45_12, ptInt_45_13)
                lnSegment34_16.SetDatabaseDefaults(db)
                lnSegment34_16.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_16)
                Dim lnSegment34_17 As New Line(ptInt_45_16, ptInt_45_17)
                lnSegment34_17.SetDatabaseDefaults(db)
                lnSegment34_17.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_17)
                Dim lnSegment34_18 As New Line(ptInt_45_13, ptInt_45_17)
                lnSegment34_18.SetDatabaseDefaults(db)
                lnSegment34_18.ColorIndex = 50
                btRecord.AppendEntity(lnSegment34_18)
                ' With Explodable set to False, references to this definition cannot be broken
                ' apart with EXPLODE.
                btRecord.Explodable = False
                ' bt.Add gives the record its ObjectId, and AddNewlyCreatedDBObject must follow so
                ' the transaction takes ownership of it.
                bt.Add(btRecord)
                myT.AddNewlyCreatedDBObject(btRecord, True)

                ' Looks the new record up by name to get the ObjectId that the reference will
                ' point to.
                Dim bkRefId As ObjectId = bt.Item(btRecord.Name)

                Dim bkRef2 As New BlockReference(ptIns, bkRefId)
                ' identifikator is reset before the drag and tested after it. Only a value of 1
                ' leads to insertion, and any other value discards the reference.
                identifikator = 0
                bkRef2.Rotation = dbRot

                Dim dinBlocku As New insertBlock(bkRef2)

                ' Runs the interactive placement through the insertBlock jig, while the reference
                ' is still outside the database.
                doc.Editor.Drag(dinBlocku)
                If identifikator = 1 Then

                    ' XData cannot be attached under an application name missing from the
                    ' RegAppTable, so "ISSObjekt" is registered on first use. The table is
                    ' upgraded to write only when a record has to be added.
                    Dim rat As RegAppTable = DirectCast(myT.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        myT.AddNewlyCreatedDBObject(ratr, True)
                    End If


                    ' The stored size label starts as strdn and is replaced only for the listed
                    ' size and material pairs, and at most one of them can match. For example, "DN
                    ' 110" with Mat_kan "SML" gives "DN 100", while "DN 110" with any other
                    ' material stays "DN 110".
                    Dim odabrano_nazivDN As String = strdn

                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        odabrano_nazivDN = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        odabrano_nazivDN = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        odabrano_nazivDN = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        odabrano_nazivDN = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        odabrano_nazivDN = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        odabrano_nazivDN = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        odabrano_nazivDN = "DN 150"
                    End If

                    ' The returned string must hold at least seven "/"-separated fields, which
                    ' become XData items 0 to 6.
                    Dim result As String = ISSdllv17.racunanje_REVelbow45_S(decRad, kf, sirinaDN)

                    ' The second character of kf's text picks the separator. If kf prints as
                    ' "1.5", commas in result become dots, and if it prints as "1,5", dots become
                    ' commas. When kf prints as "1" or "10", neither branch applies and result
                    ' stays unchanged.
                    If Mid(kf.ToString, 2, 1) = "." Then
                        result = result.Replace(",", ".")
                    End If
                    If Mid(kf.ToString, 2, 1) = "," Then
                        result = result.Replace(".", ",")
                    End If


                    ' With fewer than seven fields, sSplit(6) throws, and the uncommitted
                    ' transaction then rolls back the new definition as well.
                    Dim sSplit() As String = result.Split("/"c)

                    ' Upper bound 15 gives 16 slots, all of them filled below. Group code 1001 is
                    ' the application name and has to come first, so sSplit(0) must already be in
                    ' the RegAppTable. Code 1000 entries are plain strings.
                    Dim xdataValues(15) As TypedValue
                    xdataValues.SetValue(New TypedValue(1001, sSplit(0)), 0)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(1)), 1)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(2)), 2)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(3)), 3)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(4)), 4)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(5)), 5)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(6)), 6)
                    ' Items 7 to 15 hold the adjusted size label, Tip_kan, Mat_kan, Pro_kan and
                    ' fixed marker strings.
                    xdataValues.SetValue(New TypedValue(1000, odabrano_nazivDN), 7)
                    xdataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(1000, "L45"), 11)
                    xdataValues.SetValue(New TypedValue(1000, "ISSOe451_"), 12)
                    xdataValues.SetValue(New TypedValue(1000, "0"), 13)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim collection As New ResultBuffer(xdataValues)
                    bkRef2.XData = collection

                    ' Keeps the X and Y the reference holds after the drag but forces Z to 0.
                    bkRef2.Position = New Point3d(bkRef2.Position.X, bkRef2.Position.Y, 0)
                    Dim btr As BlockTableRecord = DirectCast(myT.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)
                    ' Sets the model space record's Origin to the origin point.
                    btr.Origin = ptIns

                    btr.AppendEntity(bkRef2)
                    ' Reapplies dbRot after appending, so the stored reference keeps the caller's
                    ' rotation whatever value it held after the drag.
                    bkRef2.Rotation = dbRot

                    ' Hands the new reference to the transaction. Without this call, the appended
                    ' entity would not be managed by the commit.
                    myT.AddNewlyCreatedDBObject(bkRef2, True)
                    rat.Dispose()

                    ' The commit stores the new definition, the RegApp record and the reference
                    ' together.
                    myT.Commit()
                    myT.Dispose()

                Else
                    ' After a cancelled drag the reference never entered the database, so it is
                    ' disposed. The uncommitted transaction also discards the new block
                    ' definition.
                    bkRef2.Dispose()
                End If

            Else

                ' The definition already exists, so no geometry is rebuilt. A reference to the
                ' existing record goes through the same drag, XData and commit sequence as above.
                Dim btrdnname As String = "ISSOe451_REAL" & imeLejera & "_" & dnSuffix
                Dim blockId As ObjectId = bt(btrdnname)
                Dim bkRef As New BlockReference(ptIns, blockId)
                identifikator = 0
                bkRef.Rotation = dbRot


                ' The jig gets a fresh reference at the origin with dbRot applied, and
                ' identifikator was just reset to 0 for the test below.
                Dim dinBlocku As New insertBlock(bkRef)
                doc.Editor.Drag(dinBlocku)
                ' As in the first branch, the insertion steps below run only when identifikator
                ' equals 1 after the drag.
                If identifikator = 1 Then
                    Dim rat As RegAppTable = DirectCast(myT.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                    If rat.Has("ISSObjekt") = False Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        myT.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    Dim odabrano_nazivDN As String = strdn


                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        odabrano_nazivDN = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        odabrano_nazivDN = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        odabrano_nazivDN = "DN 150"
                    End If

                    If strdn = "DN 50" And Mat_kan = "As" Then
                        odabrano_nazivDN = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        odabrano_nazivDN = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        odabrano_nazivDN = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        odabrano_nazivDN = "DN 150"
                    End If

                    ' This repeats the first branch's XData build, so a change to the field layout
                    ' or to the separator handling belongs in both places.
                    Dim result As String = ISSdllv17.racunanje_REVelbow45_S(decRad, kf, sirinaDN)

                    If Mid(kf.ToString, 2, 1) = "." Then
                        result = result.Replace(",", ".")
                    End If
                    If Mid(kf.ToString, 2, 1) = "," Then
                        result = result.Replace(".", ",")
                    End If


                    Dim sSplit() As String = result.Split("/"c)

                    Dim xdataValues(15) As TypedValue
                    xdataValues.SetValue(New TypedValue(1001, sSplit(0)), 0)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(1)), 1)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(2)), 2)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(3)), 3)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(4)), 4)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(5)), 5)
                    xdataValues.SetValue(New TypedValue(1000, sSplit(6)), 6)
                    xdataValues.SetValue(New TypedValue(1000, odabrano_nazivDN), 7)
                    xdataValues.SetValue(New TypedValue(1000, Tip_kan), 8)
                    xdataValues.SetValue(New TypedValue(1000, Mat_kan), 9)
                    xdataValues.SetValue(New TypedValue(1000, Pro_kan), 10)
                    xdataValues.SetValue(New TypedValue(1000, "L45"), 11)
                    xdataValues.SetValue(New TypedValue(1000, "ISSOe451_"), 12)
                    xdataValues.SetValue(New TypedValue(1000, "0"), 13)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 14)
                    xdataValues.SetValue(New TypedValue(1000, "IssObjekt"), 15)
                    Dim collection As New ResultBuffer(xdataValues)
                    bkRef.XData = collection

                    ' Z is flattened to 0 here as well, keeping the post-drag X and Y.
                    bkRef.Position = New Point3d(bkRef.Position.X, bkRef.Position.Y, 0)
                    Dim btr As BlockTableRecord = DirectCast(myT.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord)

                    btr.AppendEntity(bkRef)
                    ' Unlike the first branch, this path neither resets Rotation nor changes the
                    ' model space Origin, so the reference keeps the rotation it had after the
                    ' drag.
                    myT.AddNewlyCreatedDBObject(bkRef, True)
                    rat.Dispose()
                    myT.Commit()
                    myT.Dispose()
                Else
                    ' After a cancelled placement nothing was added, so the uncommitted
                    ' transaction leaves the drawing unchanged.
                    bkRef.Dispose()
                End If
            End If

        End Using

    End Sub



End Module
