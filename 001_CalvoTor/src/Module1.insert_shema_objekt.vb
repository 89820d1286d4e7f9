Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Newtonsoft.Json
Partial Public Module Module1
    ''' <summary>
    ''' Draws the schematic for one object: an optional label, the parts of strP15 stacked below and
    ''' above pt_insert1, and finally the block named strid tagged with p1–p12. The text "IssObjekt"
    ''' in strP14 or strP15 means "none" for that input. All entities go into the model space of the
    ''' active document, and each step runs in its own transaction.
    ''' </summary>
    Public Sub insert_shema_objekt(ByVal dblrot As Double, ByVal strP1 As String, ByVal strP15 As String, ByVal strP14 As String, ByVal strid As String, ByVal pt_insert1 As Point3d, ByVal p1 As String, ByVal p2 As String, ByVal p3 As String, ByVal p4 As String, ByVal p5 As String, ByVal p6 As String, ByVal p7 As String, ByVal p8 As String, ByVal p9 As String, ByVal p10 As String, ByVal p11 As String, ByVal p12 As String, ByVal p13 As String, ByVal p14 As String, ByVal p15 As String)
        ' Needs an open active document. Any document lock the calling context requires must
        ' already be held by the caller.
        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Application.DocumentManager.MdiActiveDocument.Database
        ' acBlkTbl and acBlkTblRec are shared by the label step, both loops and the main
        ' insertion. Each transaction assigns them again before use, so no open object is carried
        ' from one transaction into the next. Depending on the step, acBlkTblRec holds either a
        ' definition being built or model space.
        Dim acBlkTbl As BlockTable
        Dim acBlkTblRec As BlockTableRecord
        ' pt_insert is the insertion point of whichever element is placed next: first the label,
        ' then each part. Every assignment takes X from pt_insert1 and only Y varies, so the label
        ' and all parts lie on one vertical line through pt_insert1.
        Dim pt_insert As Point3d
        ' separ holds the part list for both loops. With N whole triples UBound is 3N − 1, and
        ' triple i1, counted from the end, occupies indices UBound − 3(i1 − 1) − 2 to UBound −
        ' 3(i1 − 1), as type, DN and length. For two triples UBound is 5, so i1 = 1 reads 3, 4, 5
        ' and i1 = 2 reads 0, 1, 2.
        Dim separ() As String
        ' id_block is reused. In the branches that find an existing definition it receives that
        ' definition's id, and at the end it receives the definition named strid.
        Dim id_block As ObjectId
        ' The label depends only on strP14. The part list in strP15 is handled in its own section
        ' below, so either one can be drawn without the other.
        If strP14 <> "IssObjekt" Then
            ' Both branches below overwrite dblKursor, so this starting value is never used as the
            ' label height.
            Dim dblKursor As Double = pt_insert1.Y
            If strP15 <> "IssObjekt" Then
                ' strP1 is split separately in each branch and again in the part section, because
                ' every separ_0 is local to the block that declares it.
                Dim separ_0() As String = strP1.Split(";")
                ' Worked case: with strP1 "120;20" and a return value of 30 from zbrajanje2_dn1_1,
                ' the label base sits 120 + 30 + 5 = 155 above pt_insert1. Only the first field of
                ' strP1 is read for the label.
                Dim vrdn1 As Double = zbrajanje2_dn1_1(strP15)
                ' With a part list, the label is lifted by separ_0(0), by the value
                ' zbrajanje2_dn1_1 returns for the same list, and by 5. The string field is
                ' converted to Double with the current culture.
                dblKursor = pt_insert1.Y + separ_0(0) + vrdn1 + 5.0
            Else
                ' Only the first field of strP1 is read here, so a one-field strP1 is enough when
                ' there is no part list. The second field is needed only by the part section
                ' below, which runs only when strP15 is given.
                Dim separ_0() As String = strP1.Split(";")
                ' Without a part list: "120;20" puts the label's base 125 above pt_insert1.
                dblKursor = pt_insert1.Y + separ_0(0) + 5.0
            End If
            ' Z is always 0, whatever pt_insert1.Z is.
            pt_insert = New Point3d(pt_insert1.X, dblKursor, 0)
            ' The label is written and committed in a transaction of its own before any part is
            ' drawn. Model space is opened ForWrite because appending an entity needs write access
            ' to the owning record.
            Using AcTrans As Transaction = db.TransactionManager.StartTransaction()
                acBlkTbl = AcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                Dim acText As New DBText
                ' SetDatabaseDefaults gives the text the database's current settings, such as
                ' layer and text style. The explicit height and width factor set below then
                ' override those defaults for this label.
                acText.SetDatabaseDefaults(db)
                ' With centre/bottom justification, AutoCAD places text by AlignmentPoint rather
                ' than Position, so the label's bottom centre sits on pt_insert.
                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.VerticalMode = TextVerticalMode.TextBottom
                acText.AlignmentPoint = pt_insert
                ' Rotation 0 keeps the label horizontal. dblrot is applied only to the main block
                ' at the end, never to the label or the parts.
                acText.Rotation = 0.0
                ' Height 10 and width factor 0.8 are in drawing units, the same units as the
                ' spacing fields in strP1.
                acText.Height = 10.0
                acText.WidthFactor = 0.8
                ' strP14 is written unchanged, so any text other than the sentinel becomes the
                ' label.
                acText.TextString = strP14
                acBlkTblRec.AppendEntity(acText)
                ' AppendEntity gives the text its owner, and AddNewlyCreatedDBObject puts it under
                ' the transaction. Without the second call the new object would not be committed
                ' with the transaction.
                AcTrans.AddNewlyCreatedDBObject(acText, True)

                ' Committing here makes the label permanent before the part list is read.
                AcTrans.Commit()
                AcTrans.Dispose()
            End Using
        End If
        ' This test does not depend on the label test. With strP14 as the sentinel the parts are
        ' still drawn, and with strP15 as the sentinel only the label and the main block appear.
        If strP15 <> "IssObjekt" Then
            ' Split at ";" keeps empty fields, so strP15 must not end in ";". An extra empty field
            ' would become the last length and shift every triple boundary by one.
            separ = strP15.Split(";")
            ' i1 is the triple index counted from the end and is used by all three loops. The
            ' upward loop does not iterate i1 directly; it derives i1 from i2.
            Dim i1, i2 As Integer
            ' Starting at 0 means a list whose types are all recognised leaves every triple to the
            ' downward loop and none to the upward loop.
            Dim suma_bloka As Integer = 0
            ' Triples are read from the end of strP15: i1 = 1 is the last triple, and each triple
            ' holds type, DN and length in that order. suma_bloka ends as the highest i1 whose
            ' type is none of the four part names, which is the unrecognised triple nearest the
            ' start of the string. If there is no such triple, suma_bloka stays 0. (UBound + 1) /
            ' 3 is a Double that is rounded to Integer for the loop bound, so the list must hold
            ' whole triples.
            For i1 = 1 To (UBound(separ) + 1) / 3
                ' Worked case: "Cijev;DN 110;0.86;X;DN 110;0;Revizija;DN 110;0" has UBound 8. i1 =
                ' 1 reads index 6 ("Revizija"). i1 = 2 reads index 3 ("X") and sets suma_bloka to
                ' 2. i1 = 3 reads index 0 ("Cijev"). The downward loop then draws only i1 = 3, the
                ' pipe, and the upward loop only i1 = 1, the revision.
                Dim tip_elem As String = separ(UBound(separ) - (i1 - 1) * 3 - 2)
                ' Only these four exact type names count as parts. Any other value in a type
                ' field, a spelling variant included, is treated as the marker, and the last such
                ' value found, the one nearest the start of the string, wins.
                If tip_elem <> "Revizija" And tip_elem <> "Redukcija" And tip_elem <> "Cijev" And tip_elem <> "Z_kapa" Then
                    suma_bloka = i1
                End If
            Next

            ' separ_0 is split again here because the copies made for the label exist only inside
            ' their If branches.
            Dim separ_0() As String = strP1.Split(";")
            ' Downward stacking starts separ_0(0) − separ_0(1) below pt_insert1. Both fields are
            ' strings converted to Double with the current culture, so strP1 needs at least two
            ' numeric fields whenever a part list is given. Example: "120;20" starts 100 below.
            Dim dgndbl_RazmakOdStupa As Double = separ_0(0) - separ_0(1)

            ' ras, dbl_Rev_R1 and dbl_Rev_R2 change only when DN_elem equals one of the listed
            ' strings. An unlisted DN keeps the value left by the previous part, which is 2.5
            ' before any match. The values also carry over from the downward loop into the upward
            ' one, because they are never reset.
            Dim ras As Double = 2.5
            ' dbl_Rev_R1 and dbl_Rev_R2 scale the two ends of a reduction. Only two-size DN
            ' strings set them, and only single-size strings set ras. A reduction triple therefore
            ' never changes ras, and a pipe or revision triple never changes R1 or R2.
            Dim dbl_Rev_R1 As Double = 2.5
            Dim dbl_Rev_R2 As Double = 2.5
            ' debljina_linije stays 0.6 and enters every spacing formula. With it, the common
            ' allowance ras·2.4·0.6 + 0.2·ras·2 works out to 1.44·ras + 0.4·ras = 1.84·ras, which
            ' is 4.6 at the starting ras of 2.5.
            Dim debljina_linije As Double = 0.6

            ' The triples that come before the marker in the string (i1 above suma_bloka) are
            ' stacked downward from pt_insert1. The triple right before the marker is placed first
            ' and the first triple of the string is placed last. With no marker, suma_bloka is 0
            ' and every triple is handled here. The marker triple itself is never drawn.
            For i1 = suma_bloka + 1 To (UBound(separ) + 1) / 3
                ' The triple's length field is not stored in a variable. Each use reads separ
                ' again at the triple's last index.
                Dim tip_elem As String = separ(UBound(separ) - (i1 - 1) * 3 - 2)
                Dim DN_elem As String = separ(UBound(separ) - (i1 - 1) * 3 - 1)
                'ova skripta je formirana da u excel jedinstvenog zapisa idu po redu elementi od prikljucka prema glavnom stupu, 
                'npr.: cijev;0.86; red/kapa-DN40/32; cijev;0.86; red/kapa-DN50/40, ...

                If DN_elem = "DN 32" Then
                    ' DN 32 restores the starting value 2.5. A small size that follows a larger
                    ' one therefore returns to the smallest scale instead of keeping the larger
                    ' ras.
                    ras = 2.5
                End If
                ' The table scales 2.5 by a factor per size group: 1.125 gives 2.8125, 1.25 gives
                ' 3.125, 1.375 gives 3.4375, 1.5625 gives 3.90625, 2 gives 5, 2.5 gives 6.25 and
                ' 3.125 gives 7.8125. Sizes in one group, such as DN 50 and DN 56, produce
                ' identical spacing and geometry.
                If DN_elem = "DN 50" Or DN_elem = "DN 56" Then
                    ras = 2.8125
                End If
                If DN_elem = "DN 70" Or DN_elem = "DN 75" Or DN_elem = "DN 80" Then
                    ras = 3.125
                End If
                If DN_elem = "DN 100" Or DN_elem = "DN 110" Then
                    ' With DN 100 or DN 110, ras 3.4375 makes the 1.84·ras allowance 6.325 and the
                    ' revision step of 5.34·ras 18.35625.
                    ras = 3.4375
                End If
                If DN_elem = "DN 125" Then
                    ras = 3.90625
                End If
                If DN_elem = "DN 150" Or DN_elem = "DN 160" Then
                    ' From DN 150 on the steps grow faster. 5 is twice the starting value, and DN
                    ' 250's 7.8125 gives an allowance of 1.84 × 7.8125 = 14.375.
                    ras = 5
                End If
                If DN_elem = "DN 200" Then
                    ras = 6.25
                End If
                If DN_elem = "DN 250" Then
                    ras = 7.8125
                End If

                ' For reduction pairs, R1 follows the first size and R2 the second, on the same
                ' scale as ras. In "DN 110/75", DN 110 gives 3.4375 and DN 75 gives 3.125. The
                ' strings must match exactly, including the space after "DN".
                If DN_elem = "DN 40/32" Then
                    ' The single-size table has no DN 40 entry, so 2.65625 appears only as a
                    ' reduction end.
                    dbl_Rev_R1 = 2.65625
                    dbl_Rev_R2 = 2.5
                End If
                ' R2 of each pair equals the ras of its smaller size wherever that size is in the
                ' single-size table. For example, DN 200/160 gives R2 5, the ras of DN 160, and DN
                ' 75/50 gives 2.8125, the ras of DN 50.
                If DN_elem = "DN 50/40" Or DN_elem = "DN 56/40" Then
                    dbl_Rev_R1 = 2.8125
                    dbl_Rev_R2 = 2.65625
                End If
                If DN_elem = "DN 70/56" Or DN_elem = "DN 75/50" Or DN_elem = "DN 80/50" Then
                    dbl_Rev_R1 = 3.125
                    dbl_Rev_R2 = 2.8125
                End If
                If DN_elem = "DN 100/70" Or DN_elem = "DN 110/75" Or DN_elem = "DN 100/80" Then
                    dbl_Rev_R1 = 3.4375
                    dbl_Rev_R2 = 3.125
                End If
                If DN_elem = "DN 125/100" Or DN_elem = "DN 125/110" Then
                    dbl_Rev_R1 = 3.90625
                    dbl_Rev_R2 = 3.4375
                End If
                If DN_elem = "DN 150/125" Or DN_elem = "DN 160/125" Then
                    dbl_Rev_R1 = 5
                    dbl_Rev_R2 = 3.90625
                End If
                If DN_elem = "DN 200/150" Or DN_elem = "DN 200/160" Then
                    dbl_Rev_R1 = 6.25
                    dbl_Rev_R2 = 5
                End If
                If DN_elem = "DN 250/200" Then
                    dbl_Rev_R1 = 7.8125
                    dbl_Rev_R2 = 6.25
                End If

                ' Going down, a pipe advances half its length plus the 1.84·ras allowance before
                ' it is placed and the other half after. Its insertion point is therefore its
                ' centre, and the allowance lies between it and the part placed before it.
                If tip_elem = "Cijev" Then
                    ' Worked case: with strP1 "120;20" the distance starts at 100. A "0.86" pipe
                    ' at ras 2.5 moves it to 100 + 43 + 4.6 = 147.6, so the reference goes 147.6
                    ' below pt_insert1, and after the pipe the distance reaches 190.6.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2 + ras * 2.4 * debljina_linije + 0.2 * ras * 2
                    ' Downward: Y decreases as the distance grows, and Z is fixed at 0.
                    pt_insert = New Point3d(pt_insert1.X, pt_insert1.Y - dgndbl_RazmakOdStupa, 0)

                    ' Drawing units are the length field × 100, so "0.86" gives 86.
                    Dim list_dbl As Double = separ(UBound(separ) - (i1 - 1) * 3) * 100
                    ' dbl_norm is used only for XData slot 1, not for any geometry.
                    Dim dbl_norm As Double = list_dbl / 2

                    Dim obr_dim As String
                    Dim obr_dim_i, obr_dim_len As Integer
                    ' separ_3 holds the one character of obr_dim under inspection.
                    Dim separ_3 As String
                    ' The length is rounded to 4 decimals before it becomes part of a block name,
                    ' so ×100 noise does not create near-duplicate names. For example, 0.57 × 100
                    ' is 56.99999999999999, which becomes 57. The culture's decimal separator ("."
                    ' or ",") is then turned into "_", so 86.5 gives "86_5" under either culture.
                    obr_dim = Math.Round(list_dbl, 4).ToString
                    obr_dim_len = Len(obr_dim)
                    ' Each replacement swaps one character for one character, so obr_dim_len stays
                    ' correct while the loop rewrites obr_dim.
                    For obr_dim_i = 1 To obr_dim_len
                        ' Mid is 1-based, so obr_dim_i runs from 1 to the length and reads each
                        ' character once.
                        separ_3 = Mid(obr_dim, obr_dim_i, 1)
                        If separ_3 = "." Or separ_3 = "," Then
                            ' Left takes the characters before the separator and Mid the rest
                            ' after it. For "86.5" (length 4) with the separator at position 3,
                            ' this gives "86" + "_" + "5".
                            obr_dim = Left(obr_dim, obr_dim_i - 1) + "_" + Mid(obr_dim, obr_dim_i + 1, obr_dim_len - obr_dim_i)
                        End If
                    Next
                    ' Each pipe gets its own transaction, committed at the end of whichever branch
                    ' runs. Only the name-based definitions and the registered application name
                    ' carry over to later parts.
                    Using AcTrans As Transaction = db.TransactionManager.StartTransaction()
                        ' The symbols are built around (0, 0, 0), so the origin of each definition
                        ' lands on pt_insert when the reference is placed.
                        Dim position_block2 As Point3d = New Point3d(0, 0, 0)
                        ' The table is opened for read first, so an existing definition can be
                        ' found without write access. It is upgraded only when a new definition
                        ' has to be added.
                        acBlkTbl = AcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        ' Block definitions are cached by name, built from the prefix, the length
                        ' text and the DN. If a definition with that name already exists in the
                        ' drawing, from this call or an earlier one, it is reused as is. Its
                        ' geometry is not rebuilt, so the current ras has no effect on it.
                        ' Changing the geometry below only affects names not yet defined in the
                        ' drawing.
                        If (acBlkTbl.Has("sISSvcijev" + obr_dim + separ(UBound(separ) - (i1 - 1) * 3 - 1))) = False Then
                            ' The block table was opened for read and must be upgraded before Add.
                            acBlkTbl.UpgradeOpen()
                            acBlkTblRec = New BlockTableRecord()
                            ' Worked name: length "0.86" gives obr_dim "86", and DN "DN 110" is
                            ' appended unchanged, space included, giving "sISSvcijev86DN 110".
                            acBlkTblRec.Name = "sISSvcijev" + obr_dim + separ(UBound(separ) - (i1 - 1) * 3 - 1)

                            ' dgnloc4 and dgnloc3 use angles of about π and 0 with the half length
                            ' as distance, so the line between them spans the full drawn length,
                            ' 86 for "0.86".
                            Dim dgnloc4 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 3.14159265, separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2)
                            Dim dgnloc3 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 0.0, separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2)
                            ' The distance for dgnloc5, the arc centre, is half the length plus
                            ' 1.84·ras, 47.6 for "0.86" at ras 2.5. This is the same amount the
                            ' running distance was advanced before the pipe was inserted.
                            Dim dgnloc5 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 0.0, separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2 + ras * 2.4 * debljina_linije + 0.2 * ras * 2)
                            ' AutoCAD arcs run counter-clockwise, so going from 90° to −90° gives
                            ' the half circle on the side facing the pipe line. Its radius equals
                            ' the 1.84·ras allowance used in the spacing.
                            Dim acArc As New Arc(dgnloc5, ras * 2.4 * debljina_linije + 0.2 * ras * 2, 1.57079633, -1.57079633)
                            acArc.SetDatabaseDefaults(db)
                            ' Every entity of every part definition gets ACI colour 50, whatever
                            ' the current colour setting, so all part symbols share one colour.
                            acArc.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acArc)
                            ' The line is appended after the arc. Both belong to the new record,
                            ' which is not yet in the block table at this point.
                            Dim acLine As New Line(dgnloc4, dgnloc3)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            ' With Explodable set to False, references to this definition cannot
                            ' be exploded.
                            acBlkTblRec.Explodable = False
                            acBlkTbl.Add(acBlkTblRec)
                            ' The new definition must be in the block table and in the transaction
                            ' before a reference is made, because the reference is built from the
                            ' definition's ObjectId.
                            AcTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                            ' The id is read back from the table by name. The lookup succeeds
                            ' because the record has just been added under that name.
                            Dim idblock2 As ObjectId = acBlkTbl(acBlkTblRec.Name)
                            ' The reference is placed at pt_insert, the pipe's centre as computed
                            ' above.
                            Dim acBlkRef As New BlockReference(pt_insert, idblock2)

                            ' XData can only be attached under an application name that is
                            ' registered in the RegAppTable, so "ISSObjekt" is added on first use.
                            ' The check is repeated before every insertion because each part runs
                            ' in its own transaction.
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                ' The record name must match the name used in the XData's first
                                ' slot, "ISSObjekt", exactly.
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            ' Every part gets the same 16-slot XData: the app name, six "x;y"
                            ' string pairs, the DN, p8–p10 passed through, a type tag, a name
                            ' prefix, "0" and two "IssObjekt" fillers. Only slots 1, 7, 11 and 12
                            ' differ between part types. The main object uses the same 16 slots
                            ' with p1–p11 in slots 1–11. Keep the count and the order aligned in
                            ' every copy of this block.
                            Dim aar(15) As TypedValue
                            ' XData must begin with the application name entry. All the ASCII
                            ' strings after it are stored under "ISSObjekt".
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            ' For a pipe, slot 1 holds half the drawn length, e.g. "43;0" for a
                            ' length of "0.86". ToString writes the current culture's decimal
                            ' separator.
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dbl_norm.ToString + ";0"), 1)
                            ' For parts, slots 2 to 6 hold "0;0". Only the main object fills these
                            ' slots, from p2 to p6.
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            ' Slot 7 stores the DN exactly as read from the triple, for example
                            ' "DN 110".
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            ' Slots 8 to 10 copy p8, p9 and p10 onto every part, so each part
                            ' carries the same three values as the main object's slots 8 to 10.
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            ' Slot 11 tags the part type. Pipes use the type name itself, while
                            ' revisions, reductions and caps use the shorter tags "R", "Red" and
                            ' "Z".
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                            ' The prefix in slot 12 differs from the definition name: "sISScijev_"
                            ' here, against "sISSvcijev" plus length and DN for the block itself.
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                            ' Slot 13 is "0" on parts and on the main object alike.
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            ' The ResultBuffer keeps the array order, so each index here is the
                            ' position at which this value appears in the reference's XData.
                            Dim rb As New ResultBuffer(aar)
                            ' The XData is attached before the reference is appended. The
                            ' application name it uses was registered just above in the same
                            ' transaction.
                            acBlkRef.XData = rb

                            ' Model space is reopened for write to append the reference. The new
                            ' definition already belongs to the block table, so reusing
                            ' acBlkTblRec here does not lose it.
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            ' The pipe symbol is built along its local X axis, so the reference is
                            ' turned 90° to run vertically. The revision, reduction and cap
                            ' symbols are built upright and placed without rotation.
                            acBlkRef.Rotation = 1.57079633

                            ' Appending to model space gives the reference its owner, and
                            ' AddNewlyCreatedDBObject then hands it to the transaction for commit.
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            ' Each part commits its own transaction. An exception later in the
                            ' list therefore leaves the parts already placed, and the label, in
                            ' the drawing.
                            AcTrans.Commit()
                        Else
                            ' This branch must write the same XData and rotation as the branch
                            ' that creates the definition. Any change to the tag must be made in
                            ' both branches and in both loops.
                            Dim nazivBloka_1 As String = "sISSvcijev" + obr_dim + separ(UBound(separ) - (i1 - 1) * 3 - 1)
                            ' The name is built exactly as in the Has test, so the indexer finds
                            ' the definition that the test just confirmed.
                            id_block = acBlkTbl(nazivBloka_1)
                            ' The existing definition is referenced without change, and nothing in
                            ' this branch touches its geometry. The table stays open for read
                            ' because nothing is added to it.
                            Dim acBlkRef As New BlockReference(pt_insert, id_block)
                            ' The application name is checked here too. In this branch the
                            ' definition may come from an earlier call, so the registration in the
                            ' other branch may not have run in this transaction.
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar(15) As TypedValue
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dbl_norm.ToString + ";0"), 1)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb As New ResultBuffer(aar)
                            ' Identical XData in both branches means a pipe's tag does not depend
                            ' on whether its definition was new.
                            acBlkRef.XData = rb

                            ' Model space is fetched through the same table object, which in this
                            ' branch is still open for read only.
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            ' The rotation is the same in every pipe branch of both loops, so each
                            ' pipe reference runs along world Y.
                            acBlkRef.Rotation = 1.57079633

                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        End If

                    End Using
                    ' After the second half-length, the distance points at the far end of the pipe
                    ' line, where the next part starts.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2
                End If

                ' Going down, a revision advances 5.34·ras before it is placed and 3.5·ras after,
                ' 8.84·ras in total. At ras 2.5 that is 13.35 and 8.75, 22.1 together.
                If tip_elem = "Revizija" Then
                    ' The before-step, 2.64·ras + 2.3·ras + 0.4·ras = 5.34·ras, equals the
                    ' distance used for the arc centre dgnloc3 in the revision definition.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2
                    pt_insert = New Point3d(pt_insert1.X, pt_insert1.Y - dgndbl_RazmakOdStupa, 0)
                    Using AcTrans As Transaction = db.TransactionManager.StartTransaction()
                        Dim position_block2 As Point3d = New Point3d(0, 0, 0)
                        ' The revision transaction follows the pipe pattern: the table is opened
                        ' for read, checked by name, and upgraded only when the definition is
                        ' missing.
                        acBlkTbl = AcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        ' The revision name is the prefix plus the DN only. All revisions of one
                        ' DN share the definition built with the ras in force when that name was
                        ' first created.
                        If (acBlkTbl.Has("sISSvRevizija" + separ(UBound(separ) - (i1 - 1) * 3 - 1))) = False Then
                            acBlkTbl.UpgradeOpen()
                            acBlkTblRec = New BlockTableRecord()
                            ' Worked name: DN "DN 110" gives "sISSvRevizijaDN 110". Two revisions
                            ' with different DN strings but the same ras still get separate
                            ' definitions.
                            acBlkTblRec.Name = "sISSvRevizija" + separ(UBound(separ) - (i1 - 1) * 3 - 1)

                            ' dgnloc4 and dgnloc5 sit 3.5·ras (5.34·ras − 1.84·ras) on either side
                            ' of the base. dgnloc3, the arc centre, sits 5.34·ras out.
                            Dim dgnloc4 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 4.71238898, 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2 - (2.4 * ras * debljina_linije + 0.2 * ras * 2))
                            Dim dgnloc3 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 1.57079633, 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2)
                            Dim dgnloc5 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 1.57079633, 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2 - (2.4 * ras * debljina_linije + 0.2 * ras * 2))
                            ' Running counter-clockwise from π to 0 gives the lower half circle.
                            ' 3.14159266 and 1.57079633 approximate π and π/2.
                            Dim acArc As New Arc(dgnloc3, (2.4 * ras * debljina_linije + 0.2 * ras * 2), 3.14159266, 0)
                            ' The arc uses the same database defaults and colour 50 as the other
                            ' symbol entities, so the revision matches pipes and reductions.
                            acArc.SetDatabaseDefaults(db)
                            acArc.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acArc)
                            ' The line joins dgnloc4 and dgnloc5, at 3.5·ras on each side, so it
                            ' is 7·ras long, 17.5 at ras 2.5.
                            Dim acLine As New Line(dgnloc4, dgnloc5)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            Dim acCirc As New Circle()
                            acCirc.SetDatabaseDefaults(db)
                            ' The circle sits on the definition origin, which becomes the
                            ' insertion point. Its radius is the same 1.84·ras as the arc, 4.6 at
                            ' ras 2.5.
                            acCirc.Center = position_block2
                            acCirc.Radius = (2.4 * ras * debljina_linije + 0.2 * ras * 2)
                            acCirc.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acCirc)
                            acBlkTblRec.Explodable = False
                            acBlkTbl.Add(acBlkTblRec)
                            ' The definition is added to the table and the transaction before its
                            ' id is read back. The reference below needs that id.
                            AcTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                            Dim idblock2 As ObjectId = acBlkTbl(acBlkTblRec.Name)
                            ' Unlike a pipe, the revision reference keeps rotation 0, so the
                            ' definition's own Y axis runs along world Y.
                            Dim acBlkRef As New BlockReference(pt_insert, idblock2)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            ' For revisions slot 1 is "0;0" instead of a half length, because a
                            ' revision has no length field of its own.
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            ' "R" in slot 11 and "sISSrev_" in slot 12 identify a revision. Both
                            ' revision branches in both loops carry the same pair.
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSrev_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            ' Model space is opened for write only after the XData is set, just
                            ' before the reference is appended.
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()
                        Else
                            Dim nazivBloka_1 As String = "sISSvRevizija" + separ(UBound(separ) - (i1 - 1) * 3 - 1)
                            ' Only the name is used here, so the existing definition is referenced
                            ' whatever ras is currently in force.
                            id_block = acBlkTbl(nazivBloka_1)

                            Dim acBlkRef As New BlockReference(pt_insert, id_block)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSrev_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            ' The XData matches the creating branch slot for slot, so a
                            ' reference's tag does not show whether its definition was created in
                            ' this call.
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        End If
                    End Using
                    ' Worked case: at ras 2.5 this after-step is 13.35 − 4.6 = 8.75. That is the
                    ' same 3.5·ras as the distance used for dgnloc4 at angle 4.71238898 in the
                    ' definition.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2 - (2.4 * ras * debljina_linije + 0.2 * ras * 2)
                End If

                ' Going down, a reduction advances 3.04·R2 before it is placed and 1.2·R1 after.
                ' For DN 110/75 these are 3.04 × 3.125 = 9.5 and 1.2 × 3.4375 = 4.125.
                If tip_elem = "Redukcija" Then
                    ' The before-step uses only R2 and the after-step only R1. The upward loop
                    ' uses the same two amounts in the opposite order.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 4.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2
                    pt_insert = New Point3d(pt_insert1.X, pt_insert1.Y - dgndbl_RazmakOdStupa, 0)
                    ' DN_elem must contain "/". Without it, separ_1(1) does not exist and the name
                    ' lookup throws. "DN 110/75" gives the name "sISSvRedukcijaDN 11075".
                    Dim separ_1 As String() = DN_elem.Split("/")
                    Using AcTrans As Transaction = db.TransactionManager.StartTransaction()

                        Dim position_block2 As Point3d = New Point3d(0, 0, 0)
                        ' The reduction transaction follows the same lookup-then-create pattern as
                        ' pipes and revisions.
                        acBlkTbl = AcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        ' The lookup uses the same name that is built when the definition is
                        ' created, so both loops share reduction definitions.
                        If (acBlkTbl.Has("sISSvRedukcija" + separ_1(0) + separ_1(1))) = False Then
                            acBlkTbl.UpgradeOpen()
                            acBlkTblRec = New BlockTableRecord()
                            ' Worked name: "DN 110/75" splits into "DN 110" and "75", which join
                            ' to "sISSvRedukcijaDN 11075". Two DN strings that differ only in
                            ' where the slash sits would share one name.
                            acBlkTblRec.Name = "sISSvRedukcija" + separ_1(0) + separ_1(1)

                            ' The R1 side is built 1.2·R1 (3.04·R1 − 1.84·R1) from the base, with
                            ' dgnloc4 and dgnloc7 1.84·R1 to either side of it. The R2 arc is
                            ' centred 3.04·R2 out with radius 1.84·R2, and both lines meet at
                            ' dgnloc5, the arc's lowest point.
                            Dim dgnloc6 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 4.71238898, 4.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2 - (2.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2))
                            ' dgnloc3 is the centre of the arc on the R2 side. Its distance,
                            ' 3.04·R2, matches the step taken before insertion in the downward
                            ' loop.
                            Dim dgnloc3 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 1.57079633, 4.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2)
                            Dim dgnloc5 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 1.57079633, 4.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2 - (2.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2))
                            ' As in the revision symbol, the arc runs from about π to 0, with
                            ' radius 1.84·R2, 5.75 for DN 110/75.
                            Dim acArc As New Arc(dgnloc3, (2.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2), 3.14159266, 0)
                            acArc.SetDatabaseDefaults(db)
                            acArc.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acArc)
                            ' dgnloc4 and dgnloc7 are offset from dgnloc6 by 1.84·R1 at angles of
                            ' about π and 0, forming the wide end of the outline. For DN 110/75
                            ' each offset is 6.325.
                            Dim dgnloc4 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(dgnloc6, 3.14159265, 2.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2)
                            Dim dgnloc7 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(dgnloc6, 0, 2.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2)
                            ' The first side runs from dgnloc4 to the apex dgnloc5. acLine is then
                            ' pointed at a new Line for the second side, after the first has been
                            ' appended to the record.
                            Dim acLine As New Line(dgnloc4, dgnloc5)

                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            acLine = New Line(dgnloc7, dgnloc5)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            ' Reduction definitions are made non-explodable just as pipe and
                            ' revision definitions are.
                            acBlkTblRec.Explodable = False
                            acBlkTbl.Add(acBlkTblRec)
                            AcTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                            Dim idblock2 As ObjectId = acBlkTbl(acBlkTblRec.Name)
                            ' Like revisions, reductions are inserted without rotation.
                            Dim acBlkRef As New BlockReference(pt_insert, idblock2)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            ' "Red" in slot 11 and "sISSred_" in slot 12 identify a reduction.
                            ' Slot 7 keeps the full two-size DN string, slash included.
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSred_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()
                        Else
                            Dim nazivBloka_1 As String = "sISSvRedukcija" + separ_1(0) + separ_1(1)
                            ' The lookup uses the joined halves of DN_elem, so this branch depends
                            ' on the same "/" split as the creating branch.
                            id_block = acBlkTbl(nazivBloka_1)

                            Dim acBlkRef As New BlockReference(pt_insert, id_block)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSred_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        End If
                    End Using
                    ' Worked case: for DN 110/75 the after-step is 3.04 × 3.4375 − 1.84 × 3.4375 =
                    ' 4.125, the 1.2·R1 distance used for dgnloc6 in the definition.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 4.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2 - (2.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2)
                End If

            Next

            ' Upward stacking restarts at separ_0(0) above pt_insert1, independent of where the
            ' downward stack ended.
            dgndbl_RazmakOdStupa = separ_0(0)
            ' The upward loop walks i1 from suma_bloka − 1 down to 1, which runs from the triple
            ' right after the marker to the last triple of the string. With suma_bloka at 0 or 1
            ' the range is empty and nothing is drawn upward. Any other unrecognised triple in
            ' this range draws nothing, but it still updates ras if its DN matches.
            For i2 = 1 To suma_bloka - 1

                ' Worked case: with suma_bloka 4, i2 = 1, 2, 3 gives i1 = 3, 2, 1. The triple
                ' right after the marker is placed first, nearest pt_insert1, and the last triple
                ' of the string ends up highest.
                i1 = suma_bloka - i2

                Dim tip_elem As String = separ(UBound(separ) - (i1 - 1) * 3 - 2)
                ' Type and DN are read from the same positions as in the downward loop; only the
                ' order in which triples are visited differs.
                Dim DN_elem As String = separ(UBound(separ) - (i1 - 1) * 3 - 1)
                'ova skripta je formirana da u excel jedinstvenog zapisa idu po redu elementi od prikljucka prema glavnom stupu, 
                'npr.: cijev;0.86; red/kapa-DN40/32; cijev;0.86; red/kapa-DN50/40, ...

                If DN_elem = "DN 32" Then
                    ' These tables repeat the downward ones, and any change must be made in both
                    ' copies. Pipe, revision and reduction definitions are shared by name between
                    ' the loops, and whichever loop first creates a name fixes its geometry.
                    ras = 2.5
                End If
                If DN_elem = "DN 50" Or DN_elem = "DN 56" Then
                    ras = 2.8125
                End If
                If DN_elem = "DN 70" Or DN_elem = "DN 75" Or DN_elem = "DN 80" Then
                    ras = 3.125
                End If
                If DN_elem = "DN 100" Or DN_elem = "DN 110" Then
                    ras = 3.4375
                End If
                If DN_elem = "DN 125" Then
                    ras = 3.90625
                End If
                If DN_elem = "DN 150" Or DN_elem = "DN 160" Then
                    ras = 5
                End If
                If DN_elem = "DN 200" Then
                    ras = 6.25
                End If
                If DN_elem = "DN 250" Then
                    ras = 7.8125
                End If

                ' The reduction pairs here match the downward table entry for entry, so a given DN
                ' string yields the same R1 and R2 in either direction.
                If DN_elem = "DN 40/32" Then

                    dbl_Rev_R1 = 2.65625
                    dbl_Rev_R2 = 2.5
                End If
                If DN_elem = "DN 50/40" Or DN_elem = "DN 56/40" Then
                    dbl_Rev_R1 = 2.8125
                    dbl_Rev_R2 = 2.65625
                End If
                If DN_elem = "DN 70/56" Or DN_elem = "DN 75/50" Or DN_elem = "DN 80/50" Then
                    dbl_Rev_R1 = 3.125
                    dbl_Rev_R2 = 2.8125
                End If
                If DN_elem = "DN 100/70" Or DN_elem = "DN 110/75" Or DN_elem = "DN 100/80" Then
                    dbl_Rev_R1 = 3.4375
                    dbl_Rev_R2 = 3.125
                End If
                If DN_elem = "DN 125/100" Or DN_elem = "DN 125/110" Then
                    dbl_Rev_R1 = 3.90625
                    dbl_Rev_R2 = 3.4375
                End If
                If DN_elem = "DN 150/125" Or DN_elem = "DN 160/125" Then
                    dbl_Rev_R1 = 5
                    dbl_Rev_R2 = 3.90625
                End If
                If DN_elem = "DN 200/150" Or DN_elem = "DN 200/160" Then
                    dbl_Rev_R1 = 6.25
                    dbl_Rev_R2 = 5
                End If
                If DN_elem = "DN 250/200" Then
                    dbl_Rev_R1 = 7.8125
                    dbl_Rev_R2 = 6.25
                End If

                ' Going up, the pipe order is reversed: half the length before it is placed, and
                ' half plus the 1.84·ras allowance after. The allowance therefore lies on the side
                ' away from pt_insert1.
                If tip_elem = "Cijev" Then
                    ' Worked case: with strP1 "120;20" the upward distance starts at 120. A "0.86"
                    ' pipe is placed 120 + 43 = 163 above pt_insert1, and the distance then moves
                    ' to 163 + 43 + 4.6 = 210.6.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2
                    ' Upward parts add the distance to pt_insert1.Y, where the downward loop
                    ' subtracts it.
                    pt_insert = New Point3d(pt_insert1.X, pt_insert1.Y + dgndbl_RazmakOdStupa, 0)

                    Dim list_dbl As Double = separ(UBound(separ) - (i1 - 1) * 3) * 100
                    ' As in the downward loop, dbl_norm feeds only XData slot 1.
                    Dim dbl_norm As Double = list_dbl / 2

                    Dim obr_dim As String
                    Dim obr_dim_i, obr_dim_len As Integer
                    Dim separ_3 As String
                    obr_dim = Math.Round(list_dbl, 4).ToString
                    obr_dim_len = Len(obr_dim)
                    ' The separator replacement matches the downward loop, so the same length
                    ' gives the same name in both directions.
                    For obr_dim_i = 1 To obr_dim_len
                        separ_3 = Mid(obr_dim, obr_dim_i, 1)

                        If separ_3 = "." Or separ_3 = "," Then
                            obr_dim = Left(obr_dim, obr_dim_i - 1) + "_" + Mid(obr_dim, obr_dim_i + 1, obr_dim_len - obr_dim_i)
                        End If
                    Next

                    Using AcTrans As Transaction = db.TransactionManager.StartTransaction()
                        Dim position_block2 As Point3d = New Point3d(0, 0, 0)
                        ' Each upward part also gets its own transaction, so a failure partway up
                        ' leaves the downward parts and the lower upward parts in the drawing.
                        acBlkTbl = AcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        ' The naming is the same as in the downward loop, so both directions share
                        ' pipe definitions for equal length and DN.
                        If (acBlkTbl.Has("sISSvcijev" + obr_dim + separ(UBound(separ) - (i1 - 1) * 3 - 1))) = False Then
                            acBlkTbl.UpgradeOpen()
                            acBlkTblRec = New BlockTableRecord()
                            acBlkTblRec.Name = "sISSvcijev" + obr_dim + separ(UBound(separ) - (i1 - 1) * 3 - 1)
                            ' The geometry here must stay identical to the downward copy, since
                            ' the loop that first creates a given name fixes the symbol for both.
                            Dim dgnloc4 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 3.14159265, separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2)
                            Dim dgnloc3 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 0.0, separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2)
                            Dim dgnloc5 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 0.0, separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2 + ras * 2.4 * debljina_linije + 0.2 * ras * 2)
                            ' The arc's radius and angles equal the downward copy's, 4.6 at ras
                            ' 2.5, running from about π/2 to −π/2.
                            Dim acArc As New Arc(dgnloc5, ras * 2.4 * debljina_linije + 0.2 * ras * 2, 1.57079633, -1.57079633)
                            acArc.SetDatabaseDefaults(db)
                            acArc.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acArc)
                            Dim acLine As New Line(dgnloc4, dgnloc3)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            acBlkTblRec.Explodable = False
                            acBlkTbl.Add(acBlkTblRec)
                            AcTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                            ' As in the downward loop, the id is taken from the table after the
                            ' record is added, and the reference is made from it.
                            Dim idblock2 As ObjectId = acBlkTbl(acBlkTblRec.Name)
                            Dim acBlkRef As New BlockReference(pt_insert, idblock2)

                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar(15) As TypedValue
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            ' Slot 1 holds half the drawn length here too, with the current
                            ' culture's decimal separator.
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dbl_norm.ToString + ";0"), 1)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb As New ResultBuffer(aar)
                            acBlkRef.XData = rb
                            ' Model space is reopened for write in this transaction before the
                            ' reference is appended.
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            ' The upward pipes use the same 90° turn as the downward ones, so
                            ' pipes in both directions run along world Y.
                            acBlkRef.Rotation = 1.57079633

                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()
                        Else
                            Dim nazivBloka_1 As String = "sISSvcijev" + obr_dim + separ(UBound(separ) - (i1 - 1) * 3 - 1)
                            ' The name lookup matches the one in the Has test above, so it returns
                            ' the existing pipe definition.
                            id_block = acBlkTbl(nazivBloka_1)
                            Dim acBlkRef As New BlockReference(pt_insert, id_block)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar(15) As TypedValue
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, dbl_norm.ToString + ";0"), 1)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb As New ResultBuffer(aar)
                            acBlkRef.XData = rb
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkRef.Rotation = 1.57079633

                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        End If

                    End Using
                    ' After this step the distance equals the insertion offset plus half the
                    ' length plus 1.84·ras. That is the same offset as the arc centre dgnloc5 in
                    ' the definition.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + separ(UBound(separ) - (i1 - 1) * 3) * 100 / 2 + ras * 2.4 * debljina_linije + 0.2 * ras * 2
                End If

                ' Going up, a revision takes 3.5·ras before it is placed and 5.34·ras after, the
                ' reverse of the downward order. The total per revision is again 8.84·ras, 22.1 at
                ' ras 2.5.
                If tip_elem = "Revizija" Then
                    ' The before-step subtracts the 1.84·ras allowance from 5.34·ras, leaving
                    ' 3.5·ras, 8.75 at ras 2.5.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2 - (2.4 * ras * debljina_linije + 0.2 * ras * 2)
                    pt_insert = New Point3d(pt_insert1.X, pt_insert1.Y + dgndbl_RazmakOdStupa, 0)
                    Using AcTrans As Transaction = db.TransactionManager.StartTransaction()
                        Dim position_block2 As Point3d = New Point3d(0, 0, 0)
                        acBlkTbl = AcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        If (acBlkTbl.Has("sISSvRevizija" + separ(UBound(separ) - (i1 - 1) * 3 - 1))) = False Then
                            acBlkTbl.UpgradeOpen()
                            acBlkTblRec = New BlockTableRecord()
                            acBlkTblRec.Name = "sISSvRevizija" + separ(UBound(separ) - (i1 - 1) * 3 - 1)
                            ' Here the lower endpoint is called dgnloc6, where the downward copy
                            ' calls it dgnloc4. The angle and distance are the same, so both loops
                            ' build identical revision definitions.
                            Dim dgnloc6 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 4.71238898, 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2 - (2.4 * ras * debljina_linije + 0.2 * ras * 2))
                            Dim dgnloc3 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 1.57079633, 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2)
                            Dim dgnloc5 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 1.57079633, 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2 - (2.4 * ras * debljina_linije + 0.2 * ras * 2))
                            ' The arc centre dgnloc3 is 5.34·ras out with radius 1.84·ras,
                            ' matching the downward copy.
                            Dim acArc As New Arc(dgnloc3, (2.4 * ras * debljina_linije + 0.2 * ras * 2), 3.14159266, 0)
                            acArc.SetDatabaseDefaults(db)
                            acArc.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acArc)
                            ' The line joins dgnloc6 and dgnloc5, 7·ras in total, 17.5 at ras 2.5.
                            Dim acLine As New Line(dgnloc6, dgnloc5)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            Dim acCirc As New Circle()
                            acCirc.SetDatabaseDefaults(db)
                            acCirc.Center = position_block2
                            acCirc.Radius = (2.4 * ras * debljina_linije + 0.2 * ras * 2)
                            acCirc.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acCirc)
                            acBlkTblRec.Explodable = False
                            acBlkTbl.Add(acBlkTblRec)
                            AcTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                            Dim idblock2 As ObjectId = acBlkTbl(acBlkTblRec.Name)
                            ' The revision reference is placed unrotated at pt_insert, as in the
                            ' downward loop.
                            Dim acBlkRef As New BlockReference(pt_insert, idblock2)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            ' The tag pair "R" and "sISSrev_" is the same as for revisions drawn
                            ' downward.
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSrev_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        Else
                            Dim nazivBloka_1 As String = "sISSvRevizija" + separ(UBound(separ) - (i1 - 1) * 3 - 1)
                            id_block = acBlkTbl(nazivBloka_1)

                            ' The existing definition is referenced as is. Its circle, line and
                            ' arc keep the ras in force when the name was first created.
                            Dim acBlkRef As New BlockReference(pt_insert, id_block)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSrev_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        End If
                    End Using
                    ' The operands appear in a different order from the downward after-step, but
                    ' the amount added is 5.34·ras, 13.35 at ras 2.5.
                    dgndbl_RazmakOdStupa = 4.4 * ras * debljina_linije + 2.3 * ras + 0.2 * ras * 2 + dgndbl_RazmakOdStupa
                End If

                ' Going up, a reduction advances 1.2·R1 first and 3.04·R2 after. For DN 110/75
                ' these are 4.125 and 9.5, so the reference sits 4.125 beyond the previous end.
                If tip_elem = "Redukcija" Then
                    ' 3.04·R1 − 1.84·R1 = 1.2·R1, the distance used for dgnloc6 in the definition.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 4.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2 - (2.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2)
                    pt_insert = New Point3d(pt_insert1.X, pt_insert1.Y + dgndbl_RazmakOdStupa, 0)
                    Dim separ_1 As String() = DN_elem.Split("/")
                    Using AcTrans As Transaction = db.TransactionManager.StartTransaction()
                        Dim position_block2 As Point3d = New Point3d(0, 0, 0)
                        acBlkTbl = AcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        If (acBlkTbl.Has("sISSvRedukcija" + separ_1(0) + separ_1(1))) = False Then
                            acBlkTbl.UpgradeOpen()
                            acBlkTblRec = New BlockTableRecord()
                            acBlkTblRec.Name = "sISSvRedukcija" + separ_1(0) + separ_1(1)
                            ' dgnloc6 is built from R1 exactly as in the downward copy, so the
                            ' same name yields the same outline.
                            Dim dgnloc6 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 4.71238898, 4.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2 - (2.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2))
                            Dim dgnloc3 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 1.57079633, 4.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2)
                            Dim dgnloc5 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 1.57079633, 4.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2 - (2.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2))
                            ' The arc is centred 3.04·R2 out with radius 1.84·R2, 9.5 and 5.75 for
                            ' DN 110/75.
                            Dim acArc As New Arc(dgnloc3, (2.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2), 3.14159266, 0)
                            acArc.SetDatabaseDefaults(db)
                            acArc.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acArc)
                            Dim dgnloc4 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(dgnloc6, 3.14159265, 2.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2)
                            Dim dgnloc7 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(dgnloc6, 0, 2.4 * dbl_Rev_R1 * debljina_linije + 0.2 * dbl_Rev_R1 * 2)
                            ' The two sides again meet at dgnloc5, the apex shared with the arc.
                            Dim acLine As New Line(dgnloc4, dgnloc5)

                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            acLine = New Line(dgnloc7, dgnloc5)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            acBlkTblRec.Explodable = False
                            acBlkTbl.Add(acBlkTblRec)
                            AcTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                            Dim idblock2 As ObjectId = acBlkTbl(acBlkTblRec.Name)
                            ' The reduction reference is placed unrotated, like every other part
                            ' except pipes.
                            Dim acBlkRef As New BlockReference(pt_insert, idblock2)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            ' The upward tag pair "Red" and "sISSred_" matches the downward one.
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSred_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()
                        Else
                            Dim nazivBloka_1 As String = "sISSvRedukcija" + separ_1(0) + separ_1(1)
                            ' As downward, the existing definition is found by the joined DN
                            ' halves and reused as is.
                            id_block = acBlkTbl(nazivBloka_1)

                            Dim acBlkRef As New BlockReference(pt_insert, id_block)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSred_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        End If
                    End Using
                    ' Worked case: 2.64 × 3.125 + 0.4 × 3.125 = 9.5 for DN 110/75, which equals
                    ' the distance used for the arc centre dgnloc3.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 4.4 * dbl_Rev_R2 * debljina_linije + 0.2 * dbl_Rev_R2 * 2
                End If
                ' Only the upward loop has a Z_kapa branch. A cap triple in the downward range
                ' matches none of the downward branches and draws nothing there, although its DN
                ' can still change ras.
                If tip_elem = "Z_kapa" Then
                    ' The end cap advances 0.4·0.6·ras = 0.24·ras before and again after placing.
                    ' With ras 2.5 that is 0.6 each time.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 0.4 * ras * debljina_linije
                    ' The cap is placed 0.24·ras beyond the previous end, 0.6 at ras 2.5.
                    pt_insert = New Point3d(pt_insert1.X, pt_insert1.Y + dgndbl_RazmakOdStupa, 0)
                    Using AcTrans As Transaction = db.TransactionManager.StartTransaction()
                        Dim position_block2 As Point3d = New Point3d(0, 0, 0)
                        ' The cap transaction uses the same lookup-then-create pattern as the
                        ' other parts.
                        acBlkTbl = AcTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                        ' The cap name is the prefix plus the DN, so one definition serves each
                        ' DN.
                        If (acBlkTbl.Has("sISSOvk" + separ(UBound(separ) - (i1 - 1) * 3 - 1))) = False Then
                            acBlkTbl.UpgradeOpen()
                            acBlkTblRec = New BlockTableRecord()
                            ' Worked name: DN "DN 110" gives "sISSOvkDN 110". The cap's definition
                            ' prefix differs from the prefix stored in its XData slot 12.
                            acBlkTblRec.Name = "sISSOvk" + separ(UBound(separ) - (i1 - 1) * 3 - 1)
                            ' The cap outline is 1.8·ras wide and 0.24·ras high, with 0.7·ras
                            ' stubs along the base line on each side. With ras 2.5 these are 4.5,
                            ' 0.6 and 1.75.
                            Dim dgnloc4 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 0, 0.9 * ras)
                            ' dgnloc3 uses 3.141592653 as its angle, a slightly different
                            ' approximation of π from the 3.14159265 used elsewhere. The distance
                            ' is the same 0.9·ras as for dgnloc4.
                            Dim dgnloc3 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(position_block2, 3.141592653, 0.9 * ras)
                            ' dgnloc5 rises 0.24·ras from dgnloc4 at about π/2, forming the right
                            ' side. dgnloc6 mirrors it from dgnloc3 on the left.
                            Dim dgnloc5 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(dgnloc4, 1.57079633, 0.4 * ras * debljina_linije)
                            Dim acLine As New Line(dgnloc4, dgnloc5)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            Dim dgnloc6 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(dgnloc3, 1.57079633, 0.4 * ras * debljina_linije)
                            ' The left side joins dgnloc3 and dgnloc6. acLine is reassigned each
                            ' time, and every previous line has already been appended.
                            acLine = New Line(dgnloc3, dgnloc6)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            ' The top edge joins dgnloc5 and dgnloc6 and is 1.8·ras long, 4.5 at
                            ' ras 2.5.
                            acLine = New Line(dgnloc5, dgnloc6)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            ' dgnloc7 extends 0.7·ras beyond dgnloc4 at angle 0, and dgnloc8
                            ' extends the same distance beyond dgnloc3 at about π. The stubs cover
                            ' 0.9·ras to 1.6·ras on each side, and no line is drawn between
                            ' dgnloc3 and dgnloc4.
                            Dim dgnloc7 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(dgnloc4, 0, 0.7 * ras)
                            acLine = New Line(dgnloc4, dgnloc7)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            Dim dgnloc8 As Autodesk.AutoCAD.Geometry.Point3d = PolarPoint(dgnloc3, 3.14159265, 0.7 * ras)
                            acLine = New Line(dgnloc3, dgnloc8)
                            acLine.SetDatabaseDefaults(db)
                            acLine.ColorIndex = 50
                            acBlkTblRec.AppendEntity(acLine)
                            acBlkTblRec.Explodable = False
                            ' The cap definition is non-explodable and is added to the table and
                            ' the transaction before its id is read.
                            acBlkTbl.Add(acBlkTblRec)
                            AcTrans.AddNewlyCreatedDBObject(acBlkTblRec, True)
                            Dim idblock2 As ObjectId = acBlkTbl(acBlkTblRec.Name)
                            ' Caps are inserted without rotation, so the cap outline runs across
                            ' world Y.
                            Dim acBlkRef As New BlockReference(pt_insert, idblock2)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            ' "Z" in slot 11 and "sISSOk_" in slot 12 identify a cap. Slot 7 still
                            ' holds the triple's DN.
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Z"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSOk_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        Else
                            Dim nazivBloka_1 As String = "sISSOvk" + separ(UBound(separ) - (i1 - 1) * 3 - 1)
                            id_block = acBlkTbl(nazivBloka_1)

                            ' The existing cap definition is reused by name. Its size reflects the
                            ' ras in force when it was first built.
                            Dim acBlkRef As New BlockReference(pt_insert, id_block)
                            Dim rt_0 As RegAppTable = AcTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                            If rt_0.Has("ISSObjekt") = False Then
                                rt_0.UpgradeOpen()
                                Dim rtr_0 As New RegAppTableRecord
                                rtr_0.Name = "ISSObjekt"
                                rt_0.Add(rtr_0)
                                AcTrans.AddNewlyCreatedDBObject(rtr_0, True)
                            End If
                            Dim aar2(15) As TypedValue
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DN_elem), 7)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Z"), 11)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSOk_"), 12)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
                            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

                            Dim rb2 As New ResultBuffer(aar2)
                            acBlkRef.XData = rb2
                            acBlkTblRec = AcTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                            acBlkTblRec.Origin = position_block2
                            acBlkTblRec.AppendEntity(acBlkRef)
                            AcTrans.AddNewlyCreatedDBObject(acBlkRef, True)
                            AcTrans.Commit()

                        End If
                    End Using
                    ' At ras 2.5 each of the two steps is 0.6. The second step equals the 0.24·ras
                    ' height used for dgnloc5 and dgnloc6, so the next part starts at that height
                    ' above the cap's base.
                    dgndbl_RazmakOdStupa = dgndbl_RazmakOdStupa + 0.4 * ras * debljina_linije
                End If
            Next
        End If

        ' The main block is inserted last, at pt_insert1, and is the only element turned by
        ' dblrot. The schematic always runs along world Y. strid must name a block definition
        ' already in the drawing, because the lookup does not create one.
        Using oAcTrans0 As Transaction = db.TransactionManager.StartTransaction()
            ' The main block runs in its own transaction, after all parts have been committed.
            acBlkTbl = oAcTrans0.GetObject(db.BlockTableId, OpenMode.ForRead)
            id_block = acBlkTbl(strid)
            ' The main reference uses pt_insert1 unchanged, including its Z, whereas the label and
            ' the parts use Z 0.
            Dim acBlkRef As New BlockReference(pt_insert1, id_block)
            Dim rt_0 As RegAppTable = oAcTrans0.GetObject(db.RegAppTableId, OpenMode.ForRead)
            If rt_0.Has("ISSObjekt") = False Then
                rt_0.UpgradeOpen()
                Dim rtr_0 As New RegAppTableRecord
                rtr_0.Name = "ISSObjekt"
                rt_0.Add(rtr_0)
                oAcTrans0.AddNewlyCreatedDBObject(rtr_0, True)
            End If
            ' The main object uses the same 16-slot array size as the parts, so the values in
            ' slots 13 to 15 line up across the object and its parts.
            Dim aar2(15) As TypedValue
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
            ' Slots 1 to 11 take p1 to p11 unchanged. strP1, which drives the spacing, is a
            ' separate parameter and is not stored here.
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p1), 1)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p2), 2)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p3), 3)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p4), 4)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p5), 5)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p6), 6)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p7), 7)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
            ' Slot 11 holds p11 where parts hold their type tag, so the type tag and p11 share one
            ' position.
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p11), 11)

            ' Slot 12 gets "s" in front of p12. Slot 13 and the two fillers follow the same layout
            ' as the parts.
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "s" + p12), 12)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 14)
            aar2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "IssObjekt"), 15)

            Dim rb2 As New ResultBuffer(aar2)
            ' The main object's XData can differ from a part's only in slots 1 to 7, 11 and 12.
            ' Slots 8 to 10 carry the same p8 to p10 on both.
            acBlkRef.XData = rb2
            ' Model space is opened for write only now, after the XData has been built.
            acBlkTblRec = oAcTrans0.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            ' Rotation is in radians, so dblrot must be given in radians. It turns only the main
            ' block, about pt_insert1.
            acBlkRef.Rotation = dblrot
            acBlkTblRec.AppendEntity(acBlkRef)
            oAcTrans0.AddNewlyCreatedDBObject(acBlkRef, True)
            ' This commit places the main block last, after the label and parts committed earlier.
            oAcTrans0.Commit()
            oAcTrans0.Dispose()
        End Using
    End Sub
End Module
