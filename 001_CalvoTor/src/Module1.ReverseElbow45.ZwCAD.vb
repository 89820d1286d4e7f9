' Builds a block definition made only of line segments, unless one with the same name already
' exists, and then lets the user drag a reference to it. One group of lines runs horizontally and
' vertically and a second group runs along the pi/4 and 7pi/4 directions. Their points come from
' Module1.PolarPoint offsets of the module-level sirinaDN and of decRad scaled by kf, all measured
' from the origin. After the drag, the module-level identifikator decides the outcome. Only the
' value 1 attaches XData built from ISSdllv17.racunanje_REVelbow45_S, Mat_kan, Tip_kan and
' Pro_kan, and places the reference in model space on layer strLejer; all of this happens in one
' transaction that is committed only on that path.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry
Imports ZwSoft.ZwCAD.Runtime
Imports ZwSoft.ZwCAD.Colors
Imports System.Runtime.InteropServices


Partial Public Module Module1
#Region "ELBOW 45 REVERZ"
    ''' <summary>
    ''' strdn must hold at least three characters, because Mid with a negative length throws.
    ''' imeLejera only becomes part of the block name, while the reference goes onto strLejer. dbRot
    ''' is set as the reference rotation both before and after the drag.
    ''' </summary>
    Public Sub ReverseElbow45(ByVal strdn As String, ByVal decRad As Decimal, ByVal dbRot As Double, ByVal strTocka As String, ByVal imeLejera As String)
        Dim mdiActiveDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = mdiActiveDoc.Database
        ' Every point and the block reference are measured from this origin, so the block's base
        ' point is the drawing origin.
        Dim ptIns As New Point3d(0, 0, 0)

        Dim ptOut1 As Point3d
        Dim ptOut2 As Point3d
        Dim ptOut3 As Point3d
        Dim ptOut4 As Point3d
        Dim ptOut5 As Point3d
        Dim ptOut6 As Point3d
        Dim ptOut7 As Point3d
        Dim ptOut8 As Point3d
        Dim ptOut9 As Point3d
        Dim ptOut10 As Point3d
        Dim ptOut11 As Point3d
        Dim ptOut12 As Point3d
        Dim ptOut13 As Point3d
        Dim ptOut14 As Point3d
        Dim ptOut15 As Point3d
        Dim ptOut16 As Point3d
        Dim ptOut17 As Point3d
        Dim ptOut18 As Point3d
        Dim ptOut19 As Point3d
        Dim ptOut20 As Point3d
        Dim ptOut21 As Point3d
        Dim ptOut22 As Point3d
        Dim ptOut23 As Point3d
        Dim ptOut24 As Point3d
        Dim ptOut25 As Point3d
        Dim ptOut26 As Point3d
        Dim bd As BlockReference
        Dim insBlock As insertBlock
        Dim objId As ObjectId
        Dim strdnn As String
        ' Drops the first three characters, so "DN 110" (length 6) gives Mid("DN 110", 4, 3) =
        ' "110". The block name uses this unmapped number, even where the XData DN is replaced
        ' further down.
        strdnn = [Mid](strdn, 4, Len(strdn) - 3)
        ' The block definition, the registered application and the reference all belong to this
        ' one transaction. Leaving the Using block without Commit therefore discards a block
        ' definition that was just created as well.
        Using acTrans As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)

            '====== ZA BLOK
            If bt.Has("ISSOe451_REAL" & imeLejera & "_" & strdnn) = False Then
                ' The block table was opened for reading and must be upgraded before a record can
                ' be added.
                bt.UpgradeOpen()
                ' Add the new block to the block table
                Dim pTabRec As BlockTableRecord = New BlockTableRecord()
                Dim acLine As Line
                pTabRec.Name = "ISSOe451_REAL" & imeLejera & "_" & strdnn
                ' The reference cannot be exploded into loose lines, so the drawing keeps it as
                ' one object carrying the XData.
                pTabRec.Explodable = False
                bt.Add(pTabRec)
                ' The new record must join the transaction before entities are appended to it.
                acTrans.AddNewlyCreatedDBObject(pTabRec, True)

                '======== GEOMETRIJA =========
                ptOut1 = Module1.PolarPoint(ptIns, 1.57079633, 1.6 * sirinaDN)
                ptOut2 = Module1.PolarPoint(ptIns, 4.71238898, 1.6 * sirinaDN)
                ' With sirinaDN = 10, ptOut3 = (-6.627, 16) and ptOut4 = (6.627, -16).
                ptOut3 = Module1.PolarPoint(ptOut1, 3.14159265, 0.6627 * sirinaDN)
                ptOut4 = Module1.PolarPoint(ptOut2, 0, 0.6627 * sirinaDN)
                ' With decRad = 1 and kf = 1 the offset is 2, so ptOut5 = (-8.627, 16). The top
                ' outline segment then runs from ptOut3 to ptOut5.
                ptOut5 = Module1.PolarPoint(ptOut3, 3.14159265, (2 * decRad) * kf)
                acLine = New Line(ptOut3, ptOut5)
                acLine.SetDatabaseDefaults(db)
                pTabRec.AppendEntity(acLine)

                ' ptOut6 lies 3.2 * sirinaDN below ptOut5, at the height of ptOut2, so the ptOut4
                ' to ptOut6 line is the bottom edge at y = -1.6 * sirinaDN.
                ptOut6 = Module1.PolarPoint(ptOut5, 4.71238898, 3.2 * sirinaDN)
                acLine = New Line(ptOut4, ptOut6)
                acLine.SetDatabaseDefaults(db)
                pTabRec.AppendEntity(acLine)

                ' ptOut7 to ptOut11 form a chain below the bottom edge, each point offset from the
                ' one before. Changing one offset shifts every later point in the chain.
                ptOut7 = Module1.PolarPoint(ptOut6, 4.71238898, 0.7 * sirinaDN)

                ' The leftward offsets of 0.4 and 2 times decRad * kf scale with decRad, while the
                ' vertical offsets scale with sirinaDN.
                ptOut8 = Module1.PolarPoint(ptOut7, 3.14159265, (0.4 * decRad) * kf)
                ptOut9 = Module1.PolarPoint(ptOut8, 1.57079633, 0.3 * sirinaDN)
                ptOut10 = Module1.PolarPoint(ptOut9, 3.14159265, (2 * decRad) * kf)
                ' 2.35619449 is 3pi/4, so ptOut11 lies up and to the left of ptOut10.
                ptOut11 = Module1.PolarPoint(ptOut10, 2.35619449, 0.5657 * sirinaDN)
                '================ CIJEV ==============
                ptOut12 = Module1.PolarPoint(ptOut5, 1.57079633, 0.7 * sirinaDN)
                ptOut13 = Module1.PolarPoint(ptOut12, 3.14159265, (0.4 * decRad) * kf)
                ptOut14 = Module1.PolarPoint(ptOut13, 4.71238898, 0.3 * sirinaDN)
                ptOut15 = Module1.PolarPoint(ptOut14, 3.14159265, (2 * decRad) * kf)
                ptOut16 = Module1.PolarPoint(ptOut15, 3.92699082, 0.5657 * sirinaDN)
                ' The lines from here on connect the two mirrored chains. Each one reuses the
                ' single acLine variable, so it has to be appended before the variable is
                ' reassigned.
                acLine = New Line(ptOut7, ptOut12)
                acLine.SetDatabaseDefaults(db)
                ' These connecting lines get the fixed colour index 50. The outline lines keep the
                ' colour set by SetDatabaseDefaults.
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut7, ptOut8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)


                acLine = New Line(ptOut12, ptOut13)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut13, ptOut8)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)

                acLine = New Line(ptOut9, ptOut10)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut14, ptOut15)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut10, ptOut15)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut15, ptOut16)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)

                acLine = New Line(ptOut10, ptOut11)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut11, ptOut16)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                '================ CIJEV ==============
                ptOut17 = Module1.PolarPoint(ptOut3, 0.78539816, (2 * decRad) * kf)
                acLine = New Line(ptOut3, ptOut17)
                acLine.SetDatabaseDefaults(db)
                pTabRec.AppendEntity(acLine)
                ' 5.49778714 is 7pi/4, which is perpendicular to pi/4. ptOut18 therefore sits
                ' across from ptOut17 at a distance of 3.2 * sirinaDN, and ptOut4 is joined to it.
                ptOut18 = Module1.PolarPoint(ptOut17, 5.49778714, 3.2 * sirinaDN)
                acLine = New Line(ptOut4, ptOut18)
                acLine.SetDatabaseDefaults(db)
                pTabRec.AppendEntity(acLine)
                ' These points repeat the chain pattern of the first part, but along pi/4 and
                ' 7pi/4: ptOut19 to ptOut22 hang off ptOut18 and ptOut23 to ptOut26 hang off
                ' ptOut17.
                ptOut19 = Module1.PolarPoint(ptOut18, 0, 0.5657 * sirinaDN)
                ptOut20 = Module1.PolarPoint(ptOut19, 0.78539816, (2 * decRad) * kf)
                ptOut21 = Module1.PolarPoint(ptOut20, 5.49778714, 0.3 * sirinaDN)
                ptOut22 = Module1.PolarPoint(ptOut21, 0.78539816, (0.4 * decRad) * kf)
                ptOut23 = Module1.PolarPoint(ptOut17, 1.57079633, 0.5657 * sirinaDN)
                ptOut24 = Module1.PolarPoint(ptOut23, 0.78539816, (2 * decRad) * kf)
                ptOut25 = Module1.PolarPoint(ptOut24, 2.35619449, 0.3 * sirinaDN)
                ptOut26 = Module1.PolarPoint(ptOut25, 0.78539816, (0.4 * decRad) * kf)
                ' The angled outline's connecting lines get colour index 50, the same as the first
                ' part's.
                acLine = New Line(ptOut18, ptOut17)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut18, ptOut19)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)

                acLine = New Line(ptOut17, ptOut23)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut19, ptOut23)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut19, ptOut20)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)

                acLine = New Line(ptOut23, ptOut24)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)

                acLine = New Line(ptOut21, ptOut25)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut21, ptOut22)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut25, ptOut26)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)
                acLine = New Line(ptOut22, ptOut26)
                acLine.SetDatabaseDefaults(db)
                acLine.ColorIndex = 50
                pTabRec.AppendEntity(acLine)

                ' The record was added to bt above, so looking up its name now returns the new
                ' definition's id.
                objId = bt(pTabRec.Name)
                bd = New BlockReference(ptIns, objId)
                ' identifikator is reset before the drag because the code reads it after
                ' Editor.Drag to decide whether to save.
                identifikator = 0
                ' Setting the rotation before the drag makes the jig show the reference already
                ' rotated by dbRot.
                bd.Rotation = dbRot
                insBlock = New insertBlock(bd)
                ' insertBlock wraps the reference for Editor.Drag. Until it is appended, the
                ' reference exists only in memory.
                mdiActiveDoc.Editor.Drag(insBlock)
                ' Only identifikator = 1 saves anything. Every other value goes to the Else
                ' branch, which disposes the reference without committing.
                If identifikator = 1 Then
                    Dim regTable As RegAppTable = acTrans.GetObject(db.RegAppTableId,
                                                                                    OpenMode.ForRead)

                    ' The ISSObjekt application is registered only once per drawing; later calls
                    ' find it and skip the upgrade.
                    If regTable.Has("ISSObjekt") = False Then
                        regTable.UpgradeOpen()
                        Dim regTableRecord As RegAppTableRecord
                        regTableRecord = New RegAppTableRecord
                        regTableRecord.Name = "ISSObjekt"
                        regTable.Add(regTableRecord)
                        acTrans.AddNewlyCreatedDBObject(regTableRecord, True)
                    End If
                    '------ ZA XDATA TREBA UMECI <2 razmaka IZMEDU dijelova stringa XData
                    '-----------------------data za promjer
                    Dim posrednistr1 As String
                    Dim posrednistrKPL As String
                    Dim feGeo2 As String()
                    ' By default the XData DN is the DN string as passed in.
                    posrednistr1 = strdn
                    ' For SML and As materials, some nominal DN strings are stored as other
                    ' values. For example, "DN 75" with Mat_kan "SML" becomes "DN 80", while "DN
                    ' 75" with "As" becomes "DN 70". Other combinations keep strdn.
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        posrednistr1 = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        posrednistr1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        posrednistr1 = "DN 150"
                    End If
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        posrednistr1 = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        posrednistr1 = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        posrednistr1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        posrednistr1 = "DN 150"
                    End If

                    '------------------------------------
                    posrednistrKPL = ISSdllv17.racunanje_REVelbow45_S(decRad, kf, sirinaDN)
                    ' This reads the second character of kf's string form. For kf = 1.5 under a
                    ' "." culture it is ".", so commas in the computed string turn into dots. For
                    ' an integer kf, or one with two integer digits, neither branch fires and the
                    ' string is kept.
                    If Mid(kf.ToString, 2, 1) = "." Then
                        posrednistrKPL = posrednistrKPL.Replace(",", ".")
                    End If
                    If Mid(kf.ToString, 2, 1) = "," Then
                        posrednistrKPL = posrednistrKPL.Replace(".", ",")
                    End If
                    ' The computed string must split on "/" into at least seven parts, since
                    ' indexes 0 to 6 are read below.
                    feGeo2 = posrednistrKPL.Split("/")
                    ' arType(15) declares 16 slots, numbered 0 to 15, and every slot is filled
                    ' before the ResultBuffer is built.
                    Dim arType(15) As TypedValue
                    ' The first value is stored with the RegAppName code, so the XData list is
                    ' headed by feGeo2(0) and not by a fixed application name.
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, feGeo2(0)), 0) 'promjer
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(1)), 1) 'duzina1
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(2)), 2) 'duzina2
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(3)), 3) 'duzina3
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(4)), 4)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(5)), 5)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(6)), 6)
                    ' The DN slot holds the possibly remapped string, not strdn.
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, posrednistr1), 7) 'DN
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8) 'TIP-Levo, Desno...
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9) 'Material- As-cijev, INOX...
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10) 'Proizvodac- HOBAS
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L45"), 11) 'Oznaka fiting
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe451_"), 12)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    ' Assigning XData replaces whatever the reference carried before with these 16
                    ' values.
                    Dim rb As New ResultBuffer(arType)
                    bd.XData = rb
                    ' Whatever elevation the drag leaves, the reference is put at Z = 0.
                    bd.Position = New Point3d(bd.Position.X, bd.Position.Y, 0)
                    ' SetDatabaseDefaults runs before the layer is assigned, so strLejer overrides
                    ' the default layer it sets.
                    bd.SetDatabaseDefaults(db)
                    bd.Layer = strLejer
                    ' Model space is opened for writing only on the accepted path.
                    Dim acBlkTblRec As BlockTableRecord = acTrans.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' Model space's origin is set to the block's origin point here, but this
                    ' branch is the only place that does it.
                    acBlkTblRec.Origin = ptIns
                    acBlkTblRec.AppendEntity(bd)
                    ' The rotation is set again after appending, so the saved reference keeps
                    ' dbRot.
                    bd.Rotation = dbRot
                    acTrans.AddNewlyCreatedDBObject(bd, True)
                    regTable.Dispose()
                    ' The commit makes the new block definition, the application record and the
                    ' reference permanent together. The explicit Dispose comes before the Using
                    ' block disposes the transaction again.
                    acTrans.Commit()
                    acTrans.Dispose()

                Else
                    ' The reference was never added to the database, so it is freed here. The
                    ' uncommitted transaction also drops the block definition created above.
                    bd.Dispose()
                End If
            Else
                Dim acBlkTblRec As BlockTableRecord
                Dim strIme As String
                ' The name must match the creation branch exactly, or the lookup in bt throws.
                strIme = "ISSOe451_REAL" & imeLejera & "_" & strdnn
                ' The stored definition is reused, so none of the geometry above runs on this
                ' path.
                objId = bt(strIme)
                bd = New BlockReference(ptIns, objId)
                identifikator = 0
                bd.Rotation = dbRot
                insBlock = New insertBlock(bd)
                mdiActiveDoc.Editor.Drag(insBlock)
                ' This path follows the creation branch step for step, except that it leaves the
                ' model-space origin and the post-append rotation untouched.
                If identifikator = 1 Then
                    Dim regTable As RegAppTable = acTrans.GetObject(db.RegAppTableId,
                                                                                    OpenMode.ForRead)

                    If regTable.Has("ISSObjekt") = False Then
                        regTable.UpgradeOpen()
                        Dim regTableRecord As RegAppTableRecord
                        regTableRecord = New RegAppTableRecord
                        regTableRecord.Name = "ISSObjekt"
                        regTable.Add(regTableRecord)
                        acTrans.AddNewlyCreatedDBObject(regTableRecord, True)
                    End If
                    '------ ZA XDATA TREBA UMECI <2 razmaka IZMEDU dijelova stringa XData
                    '-----------------------data za promjer
                    Dim posrednistr1 As String
                    Dim posrednistrKPL As String
                    Dim feGeo2 As String()
                    posrednistr1 = strdn
                    If strdn = "DN 75" And Mat_kan = "SML" Then
                        posrednistr1 = "DN 80"
                    End If
                    If strdn = "DN 110" And Mat_kan = "SML" Then
                        posrednistr1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "SML" Then
                        posrednistr1 = "DN 150"
                    End If
                    If strdn = "DN 50" And Mat_kan = "As" Then
                        posrednistr1 = "DN 56"
                    End If
                    If strdn = "DN 75" And Mat_kan = "As" Then
                        posrednistr1 = "DN 70"
                    End If
                    If strdn = "DN 110" And Mat_kan = "As" Then
                        posrednistr1 = "DN 100"
                    End If
                    If strdn = "DN 160" And Mat_kan = "As" Then
                        posrednistr1 = "DN 150"
                    End If
                    '------------------------------------
                    posrednistrKPL = ISSdllv17.racunanje_REVelbow45_S(decRad, kf, sirinaDN)
                    ' This repeats the separator matching of the creation branch, keyed on the
                    ' second character of kf's string form.
                    If Mid(kf.ToString, 2, 1) = "." Then
                        posrednistrKPL = posrednistrKPL.Replace(",", ".")
                    End If
                    If Mid(kf.ToString, 2, 1) = "," Then
                        posrednistrKPL = posrednistrKPL.Replace(".", ",")
                    End If
                    feGeo2 = posrednistrKPL.Split("/")
                    Dim arType(15) As TypedValue
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, feGeo2(0)), 0) 'promjer
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(1)), 1) 'duzina1
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(2)), 2) 'duzina2
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(3)), 3) 'duzina3
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(4)), 4)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(5)), 5)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, feGeo2(6)), 6)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, posrednistr1), 7) 'DN
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Tip_kan), 8) 'TIP-Levo, Desno...
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Mat_kan), 9) 'Material- As-cijev, INOX...
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Pro_kan), 10) 'Proizvodac- HOBAS
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "L45"), 11) 'Oznaka fiting
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "ISSOe451_"), 12)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                    arType.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)
                    Dim rb As New ResultBuffer(arType)
                    bd.XData = rb
                    bd.Position = New Point3d(bd.Position.X, bd.Position.Y, 0)
                    bd.SetDatabaseDefaults(db)
                    bd.Layer = strLejer
                    ' Model space is opened for writing only after the drag has been accepted.
                    acBlkTblRec = acTrans.GetObject(bt(BlockTableRecord.ModelSpace),
                                                      OpenMode.ForWrite)
                    ' Appending and registering with the transaction must both happen before
                    ' Commit for the reference to be saved.
                    acBlkTblRec.AppendEntity(bd)
                    acTrans.AddNewlyCreatedDBObject(bd, True)
                    regTable.Dispose()
                    acTrans.Commit()
                    acTrans.Dispose()

                Else
                    ' The in-memory reference is discarded. Nothing in the drawing changes,
                    ' because the existing block definition was already there.
                    bd.Dispose()
                End If

            End If
        End Using
    End Sub
#End Region
End Module
