Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.Geometry

Partial Public Module Module1

    ''' <summary>
    ''' Draws one object with its stack. The optional label comes first, then the symbols below the
    ''' object, then those above it, and the object block last. strP15 is ";"-separated
    ''' type;DN;length triples, or "MelremexObjekt" for no stack. strP14 is the label text, or
    ''' "MelremexObjekt" for none. The first two fields of strP1 must be numeric. p1 to p13 fill the
    ''' object's XData, while p14 and p15 are not written.
    ''' </summary>
    Public Sub insert_shema_objekt(ByVal dblrot As Double, ByVal strP1 As String, ByVal strP15 As String, ByVal strP14 As String, ByVal strid As String,
                                   ByVal pt_insert1 As Point3d,
                                   ByVal p1 As String, ByVal p2 As String, ByVal p3 As String, ByVal p4 As String, ByVal p5 As String, ByVal p6 As String, ByVal p7 As String, ByVal p8 As String, ByVal p9 As String, ByVal p10 As String, ByVal p11 As String, ByVal p12 As String, ByVal p13 As String, ByVal p14 As String, ByVal p15 As String)
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim bt As BlockTable
        If strP14 <> "MelremexObjekt" Then
            Dim pt_y As Double = pt_insert1.Y
            If strP15 <> "MelremexObjekt" Then
                ' pa(0) is a string. Adding it to a Double converts it with the current culture,
                ' and a non-numeric field throws InvalidCastException.
                Dim pa() As String = strP1.Split(";")
                Dim dblAR As Double = zbrajanje2_dn1_1(strP15)

                ' The label goes 5 units above the sum of pa(0) and zbrajanje2_dn1_1(strP15). With
                ' Y = 100, pa(0) = "40" and a result of 160, the label base is at 305.
                pt_y = pt_insert1.Y + pa(0) + dblAR + 5
            Else
                Dim pa() As String = strP1.Split(";")
                ' Without a stack the label sits 5 units above pa(0).
                pt_y = pt_insert1.Y + pa(0) + 5
            End If
            ' Z is set to 0 and not taken from pt_insert1, so the label lies at elevation 0 even
            ' when the object is inserted at another Z.
            Dim pt_vrh As New Point3d(pt_insert1.X, pt_y, 0)
            ' Nothing opened in this transaction is reused later. bt is opened again at the start
            ' of every following transaction.
            Using t As Transaction = db.TransactionManager.StartTransaction
                bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                ' Model space is opened for write because AppendEntity changes it. The block table
                ' stays read-only, since the label needs no new definition.
                Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite),
                                                         BlockTableRecord)
                ' The text exists only in memory until AppendEntity gives it an owner in model
                ' space.
                Dim acadTxt As New DBText
                ' Defaults come first, so the label takes the current layer and text style, not
                ' MELREMEX_SHEMA.
                acadTxt.SetDatabaseDefaults(db)
                ' With a justification other than left/baseline, the text is placed by
                ' AlignmentPoint, which is why Position is never assigned here.
                acadTxt.HorizontalMode = TextHorizontalMode.TextCenter
                ' With TextCenter and TextBottom, the alignment point is the bottom middle of the
                ' text, so the label grows upward and is centred on pt_insert1.X.
                acadTxt.VerticalMode = TextVerticalMode.TextBottom
                acadTxt.AlignmentPoint = pt_vrh '插入点

                ' Rotation is fixed at 0 and does not follow dblrot, so the label stays horizontal
                ' over a rotated object.
                acadTxt.Rotation = 0
                ' Height 10 and WidthFactor 0.8 are set after SetDatabaseDefaults, so they
                ' override what the current text style would supply. They are in drawing units and
                ' do not scale with any DN.
                acadTxt.Height = 10
                acadTxt.WidthFactor = 0.8
                ' strP14 is written exactly as passed, with no trimming or length check.
                acadTxt.TextString = strP14
                ' The entity must be appended before AddNewlyCreatedDBObject, so that the
                ' transaction registers an object that already has an owner.
                btr.AppendEntity(acadTxt) '將該物件添加到記錄里面
                t.AddNewlyCreatedDBObject(acadTxt, True) '將對象添加的數據庫
                ' The label is committed before any symbol is drawn and stays if a later step
                ' throws.
                t.Commit() '關閉事物處理
            End Using
        End If
        'nadalje strelice ispod objekta.....
        '-----------------------------------------------------

        If strP15 <> "MelremexObjekt" Then
            ' The split uses ";" alone, so a field that itself contains ";" shifts every later
            ' index. The loop bounds divide by 3 as a Double, and the result is converted to the
            ' Integer counter. With 11 entries, 11/3 rounds to 4, and the fourth pass of the
            ' boundary scan reads index -1. That throws IndexOutOfRangeException before anything
            ' is drawn under the object, while the label stays committed.
            Dim paR() As String = strP15.Split(";")
            'zbrajanje promjera za shemu
            Dim btr1 As BlockTableRecord
            ' i is shared by the boundary scan and the lower loop. Each For statement reassigns
            ' it, so no value carries over between them. j, inda and popm serve only the loop that
            ' rewrites the pipe length for block names.
            Dim i As Integer
            Dim j As Integer
            ' ind is used only by the upper loop, where it turns the ascending counter into a
            ' descending triple number.
            Dim ind As Integer
            Dim inda As Integer
            Dim popm As String
            Dim br1 As Integer = 0
            ' str1 holds only the type field and is read by the boundary scan alone.
            Dim str1 As String
            ' Pa1 is a second split of strP1, separate from pa in the label branch. This part
            ' reads two fields. When a stack is given, a strP1 with a single field throws
            ' IndexOutOfRangeException on the next statement, after the label has already been
            ' committed.
            Dim Pa1() As String = strP1.Split(";")
            ' Pa1(0) and Pa1(1) are strings, and the subtraction converts both with the current
            ' culture. "40;25" starts the lower stack 15 units under pt_insert1. A non-numeric
            ' field throws InvalidCastException.
            Dim visay_y As Double = Pa1(0) - Pa1(1)

            ' Triples are read from the end of paR. Triple i has its type at UBound - (i-1)*3 - 2,
            ' its DN at the next index and its length at the index after that. With 9 entries, i =
            ' 1 reads indexes 6, 7 and 8, and i = 3 reads 0, 1 and 2. The entry count must be a
            ' multiple of three or every index shifts.
            For i = 1 To (UBound(paR) + 1) / 3
                ' br1 ends as the highest i whose type is not one of the four symbol types. That
                ' is the first such triple in string order. The list therefore runs bottom to top:
                ' triples before it are drawn below the object and triples after it above. If
                ' every type is a symbol type, br1 stays 0, everything is drawn below and the
                ' upper loop does not run.
                str1 = paR(UBound(paR) - (i - 1) * 3 - 2)
                ' The drawing branches below test the same four type names. A fifth symbol type
                ' has to be added here as well. Otherwise its first occurrence is taken as the
                ' object's position and the stack is split at the wrong triple.
                If str1 = "Revizija" Or str1 = "Redukcija" Or str1 = "Cijev" Or str1 = "Z_kapa" Then

                Else
                    ' The triple numbered br1 is drawn by neither loop. The lower loop starts at
                    ' br1 + 1 and the upper loop stops at br1 - 1, so this triple only fixes where
                    ' the object sits. A second non-symbol triple with a smaller number falls into
                    ' the upper loop, matches none of its branches and adds nothing to visay_y.
                    br1 = i
                End If
            Next
            'UBound(paR) je parnovni stupanj broja elemenata niza. 
            Dim strDN As String
            ' strTIP and strDN are reassigned at the top of every pass of both loops. Only the
            ' dopr values keep state between passes.
            Dim strTIP As String
            ' dopr1, dopr2 and dopr3 start at 2.5 and are never reset between triples. A DN that
            ' matches none of the tests below, such as "DN 40" or a value with different spacing,
            ' keeps the value from the previous triple. The values also carry over from the loop
            ' below the object into the loop above it.
            Dim dopr1 As Double = 2.5 'DN32          
            Dim dopr2 As Double = 2.5 'DN40/32 
            Dim dopr3 As Double = 2.5 'DN50_40     
            ' sirGLAVE is constant, so every size formula reduces to a multiple of the current
            ' dopr. The socket radius 2.4*d*0.6 + 0.4*d is 1.84*d, the cleanout height is 5.34*d,
            ' the reducer head is 3.04*d and the cap offset is 0.24*d. With dopr1 = 3.4375 these
            ' give 6.325, 18.35625, 10.45 and 0.825.
            Dim sirGLAVE As Double = 0.6
            ' i grows from the triple just under the object toward the start of the string. Each
            ' pass moves visay_y further down from pt_insert1.
            For i = br1 + 1 To (UBound(paR) + 1) / 3
                ' The type is read two places before the end of the triple and the DN one place
                ' before it. The length, read only by the pipe branch, is the last field of the
                ' triple.
                strTIP = paR(UBound(paR) - (i - 1) * 3 - 2)
                strDN = paR(UBound(paR) - (i - 1) * 3 - 1)
                ' An exact string match is required, including the space after "DN".
                If strDN = "DN 32" Then
                    ' Each DN string appears in one test only, so at most one of the following
                    ' assignments to dopr1 runs per pass, even though the tests are separate Ifs
                    ' and not ElseIf. Reducer strings match none of these tests and leave dopr1 as
                    ' it was.
                    dopr1 = 2.5
                End If
                If strDN = "DN 50" Or strDN = "DN 56" Then
                    ' The values rise with the DN, from 2.5 for DN 32 to 7.8125 for DN 250. Sizes
                    ' listed together in one test, such as DN 100 and DN 110, get the same value
                    ' and so draw the same shape under different block names.
                    dopr1 = 2.8125
                End If
                If strDN = "DN 70" Or strDN = "DN 75" Or strDN = "DN 80" Then
                    dopr1 = 3.125
                End If
                If strDN = "DN 100" Or strDN = "DN 110" Then
                    dopr1 = 3.4375
                End If
                If strDN = "DN 125" Then
                    dopr1 = 3.90625
                End If
                If strDN = "DN 150" Or strDN = "DN 160" Then
                    dopr1 = 5
                End If
                If strDN = "DN 200" Then
                    dopr1 = 6.25
                End If
                If strDN = "DN 250" Then
                    dopr1 = 7.8125
                End If
                ' For a reducer, dopr2 equals dopr1 of its larger DN and dopr3 equals dopr1 of its
                ' smaller DN. "DN 100/70" gives 3.4375 and 3.125, the same values as "DN 100" and
                ' "DN 70" above. dopr1 is left untouched here.
                If strDN = "DN 40/32" Then
                    dopr2 = 2.65625
                    dopr3 = 2.5
                End If
                If strDN = "DN 50/40" Or strDN = "DN 56/40" Then
                    ' Every DN in a reducer group gets the same dopr2 and dopr3. "DN 110/75" and
                    ' "DN 100/70" therefore draw identical geometry, but they are stored under
                    ' different definition names.
                    dopr2 = 2.8125
                    dopr3 = 2.65625
                End If
                If strDN = "DN 70/56" Or strDN = "DN 75/50" Or strDN = "DN 80/50" Then
                    dopr2 = 3.125
                    dopr3 = 2.8125
                End If
                If strDN = "DN 100/70" Or strDN = "DN 110/75" Or strDN = "DN 100/80" Then
                    dopr2 = 3.4375
                    dopr3 = 3.125
                End If
                If strDN = "DN 125/100" Or strDN = "DN 125/110" Then
                    dopr2 = 3.90625
                    dopr3 = 3.4375
                End If

                If strDN = "DN 150/125" Or strDN = "DN 160/125" Then
                    dopr2 = 5
                    dopr3 = 3.90625
                End If
                If strDN = "DN 200/150" Or strDN = "DN 200/160" Then
                    dopr2 = 6.25
                    dopr3 = 5
                End If
                If strDN = "DN 250/200" Then
                    dopr2 = 7.8125
                    dopr3 = 6.25
                End If

                'visinski pomak za shemu . na kraj-početak se dodaje 0.6 baze
                'Pa umnožait uduljinu cijevi.
                If strTIP = "Cijev" Then
                    ' The pipe centre moves half the length plus the socket radius
                    ' 2.4*dopr1*sirGLAVE + 0.4*dopr1. The other half is added after the insert.
                    ' For "DN 110" with length "1.5": d1 = 150, radius = 4.95 + 1.375 = 6.325, so
                    ' 81.325 here and 75 afterwards, 156.325 in total.
                    visay_y = visay_y + paR(UBound(paR) - (i - 1) * 3) * 100 / 2 + 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1

                    ' The insertion point is the middle of the pipe. visay_y already includes half
                    ' the length and the socket radius, and X always stays at pt_insert1.X, so the
                    ' whole stack lines up vertically.
                    Dim pt_vrh As Point3d = New Point3d(pt_insert1.X, pt_insert1.Y - visay_y, 0)
                    Dim pro As Double
                    Dim prom_s As String
                    ' The length string is converted with the current culture before the
                    ' multiplication by 100. "1.5" gives 150 only where "." is the decimal
                    ' separator.
                    Dim d1 As Double = paR(UBound(paR) - (i - 1) * 3) * 100
                    ' pro is half the scaled length and ends up in XData slot 1. The full length
                    ' d1 appears only in the block name.
                    pro = d1 / 2
                    ' Math.Round(d1, 4).ToString follows the current culture. This loop turns
                    ' either "." or "," into "_", so 12.5 names its block "sISSvcijev12_5DN 110"
                    ' in every culture. Each replacement swaps one character for one, so inda
                    ' stays valid.
                    prom_s = Math.Round(d1, 4).ToString
                    inda = Len(prom_s)
                    For j = 1 To inda
                        popm = Mid(prom_s, j, 1)
                        If popm = "." Or popm = "," Then
                            ' Left keeps the characters before position j and Mid keeps the inda -
                            ' j characters after it. For "150,5" with j = 4 the result is "150" &
                            ' "_" & "5", giving "150_5".
                            prom_s = Microsoft.VisualBasic.Left(prom_s, j - 1) & "_" & Microsoft.VisualBasic.Mid(prom_s, j + 1, inda - j)
                        End If
                    Next

                    ' Every symbol gets its own transaction. A definition created on one pass is
                    ' therefore already committed and is found by bt.Has on any later pass that
                    ' builds the same name.
                    Using t As Transaction = db.TransactionManager.StartTransaction
                        Dim pm As Point3d
                        ' pm is the world origin. The geometry of a new definition is drawn around
                        ' it, so the insertion point of each insert is the pipe's middle.
                        pm = New Point3d(0, 0, 0)
                        ' The block table is reopened read-only in each transaction and is
                        ' upgraded only when a definition has to be added.
                        bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        ' The definition name is keyed by length and DN only. When it already
                        ' exists it is reused as it stands, so changes to the geometry below never
                        ' reach drawings that already hold a block of that name.
                        If bt.Has("sISSvcijev" & prom_s & strDN) = False Then
                            ' The block table was opened ForRead, and Add needs it open for write.
                            bt.UpgradeOpen()
                            btr1 = New BlockTableRecord
                            btr1.Name = "sISSvcijev" & prom_s & strDN
                            ' Inserts of these definitions cannot be exploded by the user.
                            btr1.Explodable = False
                            ' The name is set before Add so the table can index the record. The
                            ' record has to be in the table before AddNewlyCreatedDBObject
                            ' registers it with the transaction.
                            bt.Add(btr1)
                            t.AddNewlyCreatedDBObject(btr1, True)
                            ' In definition coordinates the pipe lies along X. pp3 and pp2 are its
                            ' two ends at -L/2 and +L/2, and pp1, the arc centre, lies one socket
                            ' radius beyond pp2.
                            Dim pp3, pp2, pp1 As Point3d
                            pp3 = PolarPoint(pm, 3.14159265, paR(UBound(paR) - (i - 1) * 3) * 100 / 2)
                            pp2 = PolarPoint(pm, 0, paR(UBound(paR) - (i - 1) * 3) * 100 / 2)
                            ' The arc faces -X and its centre is r beyond pp2, so its nearest
                            ' point touches pp2 and its two ends reach L/2 + r. Once the block is
                            ' turned, that is exactly the extent visay_y reserved above the
                            ' insertion point, so the socket meets the previous symbol.
                            pp1 = PolarPoint(pm, 0, paR(UBound(paR) - (i - 1) * 3) * 100 / 2 + 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1)

                            ' The arc runs counterclockwise from π/2 to -π/2, which is the half
                            ' circle facing -X. Its radius is the same 6.325 (for DN 110) that
                            ' visay_y adds beyond half the pipe length.
                            Dim arc1 As Arc = New Arc(pp1, 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1, 1.57079633, -1.57079633)
                            arc1.Center = pp1
                            ' SetDatabaseDefaults comes before ColorIndex, because calling it
                            ' afterwards would reset the colour to the current one. The entity's
                            ' layer is whichever layer is current while the definition is built,
                            ' not MELREMEX_SHEMA.
                            arc1.SetDatabaseDefaults(db)
                            arc1.ColorIndex = 50
                            btr1.AppendEntity(arc1)
                            Dim lin1 As Line = New Line(pp3, pp2)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)


                            ' The name lookup follows bt.Add, so it returns the record created
                            ' just above.
                            Dim id2 As ObjectId = bt(btr1.Name)
                            ' The reference is created with unit scale. Its rotation is set
                            ' further down, before it is appended.
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            ' The registered-application table is opened read-only and is upgraded
                            ' only if the name is missing.
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

                            ' XData may only name a registered application. The name is added in
                            ' this same transaction before the buffer is attached, and the check
                            ' repeats for every insert.
                            If rat.Has("MELREMEXObjekt") = False Then
                                ' Upgrading switches the table to write so that Add is allowed.
                                ' The table then stays open for write until this transaction ends.
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                ' The record is added to the table first and then handed to the
                                ' transaction, the same order used for block records.
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            ' Sixteen slots: 0 is the application name, and 1 to 15 are strings at
                            ' fixed positions. The object insert uses the same positions, so keep
                            ' them aligned with it.
                            Dim values1(15) As TypedValue

                            ' Slot 0 carries the application code and name. Every string slot that
                            ' follows in this buffer belongs to MELREMEXObjekt.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            ' Slot 1 holds half the pipe length and ";0", for example "75;0".
                            ' pro.ToString uses the current culture, so a fractional half length
                            ' may be written with a comma.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pro.ToString & ";0"), 1)

                            ' Symbols get fixed "0;0" pairs in slots 2 to 6, where the object
                            ' insert writes p2 to p6.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            ' Slot 7 repeats the DN exactly as it appears in strP15, including its
                            ' spacing.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            ' Slots 8 to 10 copy p8, p9 and p10 of the object onto every symbol of
                            ' its stack.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                            ' Slot 12 holds a fixed string for each symbol type. It differs from
                            ' the definition name, which begins "sISSvcijev" and carries the
                            ' length and the DN.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                            ' Slot 13 is "0" on symbols, the same value the object insert writes
                            ' there.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            ' Slots 14 and 15 hold the same value that strP14 and strP15 use to
                            ' mean no label and no stack.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            ' ResultBuffer takes the whole array in slot order. All sixteen
                            ' entries are set above, so none is left as a default TypedValue.
                            Dim rb1 As New ResultBuffer(values1)
                            ' The XData is attached before the reference is appended. The
                            ' application name was registered just above in the same transaction,
                            ' which this assignment needs.
                            blockRef.XData = rb1

                            ' SetDatabaseDefaults sets the current layer, so it has to run before
                            ' Layer is assigned or the insert ends up on the current layer.
                            ' MELREMEX_SHEMA is not created here and must already be in the
                            ' drawing.
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"
                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                                               OpenMode.ForWrite),
                                                               BlockTableRecord)
                            ' This sets the Origin of the model-space record to the world origin
                            ' on every insert. The new definition's own origin is not set and
                            ' keeps its default.
                            btr.Origin = pm
                            ' The pipe definition is drawn along +X. Turning the insert by π/2
                            ' stands it vertically with the socket at the top. Cleanouts, reducers
                            ' and caps are drawn vertically and keep rotation 0.
                            blockRef.Rotation = 1.57079633 'smjer u N
                            ' Rotation is assigned before appending. The reference is then owned
                            ' by model space and registered with the transaction, so the commit
                            ' keeps it.
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            ' Every symbol is committed in its own transaction. An exception later
                            ' in the loop keeps the symbols already drawn and the label, but not
                            ' the object insert, which comes last.
                            t.Commit() '关闭事物处理
                        Else

                            ' The definition already exists: only the insert and its XData are
                            ' written, identical to the branch above.
                            Dim id2 As ObjectId = bt("sISSvcijev" & prom_s & strDN)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            ' pro is computed outside the transaction, so both branches write the
                            ' same half length.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pro.ToString & ";0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1


                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"



                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                            OpenMode.ForWrite),
                                            BlockTableRecord)
                            btr.Origin = pm
                            blockRef.Rotation = 1.57079633 'smjer u N
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        End If
                    End Using
                    ' The second half of the length brings visay_y to the bottom of this pipe,
                    ' which is where the next symbol down starts.
                    visay_y = visay_y + paR(UBound(paR) - (i - 1) * 3) * 100 / 2
                End If

                'revizija
                If strTIP = "Revizija" Then
                    ' The cleanout height h is 4.4*dopr1*sirGLAVE + 2.3*dopr1 + 0.4*dopr1. For "DN
                    ' 110" that is 9.075 + 7.90625 + 1.375 = 18.35625. The whole height is added
                    ' before the insert, so its top meets the previous symbol.
                    visay_y = visay_y + 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1

                    ' The cleanout's insertion point is the centre of its circle. Because the
                    ' whole height was added just before, that centre lies h below the previous
                    ' symbol's bottom.
                    Dim pt_vrh As Point3d = New Point3d(pt_insert1.X, pt_insert1.Y - visay_y, 0)
                    Using t As Transaction = db.TransactionManager.StartTransaction
                        Dim pm As Point3d
                        pm = New Point3d(0, 0, 0)
                        bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        ' Cleanout definitions are keyed by DN alone, for example "sISSvRevizijaDN
                        ' 110". The first cleanout drawn for a DN fixes its geometry for every
                        ' later insert of that DN.
                        If bt.Has("sISSvRevizija" & strDN) = False Then
                            ' The upgrade happens only on the first cleanout of each DN. Later
                            ' ones find the definition and leave the table read-only.
                            bt.UpgradeOpen()
                            btr1 = New BlockTableRecord
                            btr1.Name = "sISSvRevizija" & strDN
                            btr1.Explodable = False
                            bt.Add(btr1)
                            t.AddNewlyCreatedDBObject(btr1, True)
                            Dim pp3, pp2, pp1 As Point3d
                            ' The distances match the advances of visay_y: h - r under the
                            ' insertion point and h above it, where r is the pipe socket radius.
                            ' For DN 110 these are 12.03125 and 18.35625.
                            pp3 = PolarPoint(pm, 4.71238898, 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1 - (2.4 * dopr1 * sirGLAVE + 0.4 * dopr1))
                            pp2 = PolarPoint(pm, 1.57079633, 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1)
                            ' pp1 lies h - r above the centre, at the lowest point of the arc
                            ' drawn next. The line from pp3 to pp1 therefore ends exactly where
                            ' the arc bottoms out.
                            pp1 = PolarPoint(pm, 1.57079633, 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1 - (2.4 * dopr1 * sirGLAVE + 0.4 * dopr1))

                            ' Counterclockwise from π to 0 is the half circle facing -Y, centred
                            ' at the top point.
                            Dim arc1 As Arc = New Arc(pp2, 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1, 3.14159266, 0)
                            arc1.Center = pp2
                            arc1.SetDatabaseDefaults(db)
                            arc1.ColorIndex = 50
                            btr1.AppendEntity(arc1)
                            ' The line runs from h - r below the centre to h - r above it,
                            ' straight through the circle. For DN 110 it is 24.0625 long.
                            Dim lin1 As Line = New Line(pp3, pp1)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            ' The circle is centred on the insertion point, so pt_vrh marks its
                            ' middle.
                            Dim cir1 As New Circle
                            cir1.SetDatabaseDefaults(db)
                            cir1.Center = pm
                            ' The circle has the same radius as the pipe socket of this DN, 6.325
                            ' for DN 110.
                            cir1.Radius = 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1
                            ' Colour 50 is applied to every entity of every symbol definition in
                            ' this method. Their layers come from SetDatabaseDefaults.
                            cir1.ColorIndex = 50
                            btr1.AppendEntity(cir1)

                            Dim id2 As ObjectId = bt(btr1.Name)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            ' Unlike a pipe, a cleanout stores no length, so slot 1 is "0;0".
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            ' Slot 11 tags the symbol type. Cleanouts carry "R", pipes "Cijev",
                            ' reducers "Red" and caps "Z".
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSrev_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"
                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                               OpenMode.ForWrite),
                               BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        Else

                            ' A reused definition keeps the geometry of the dopr1 that was current
                            ' when it was first created. Only the position and XData of this
                            ' insert depend on the present pass.
                            Dim id2 As ObjectId = bt("sISSvRevizija" & strDN)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSrev_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"

                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                              OpenMode.ForWrite),
                              BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        End If
                    End Using
                    ' Below the insertion point the cleanout reaches h - r. For DN 110, 30.3875 is
                    ' added in total.
                    visay_y = visay_y + 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1 - (2.4 * dopr1 * sirGLAVE + 0.4 * dopr1)
                End If
                'redukcija
                If strTIP = "Redukcija" Then
                    ' Going down, a reducer first adds 4.4*dopr3*sirGLAVE + 0.4*dopr3, which is
                    ' 3.04*dopr3. For "DN 110/75" that is 9.5.
                    visay_y = visay_y + 4.4 * dopr3 * sirGLAVE + 0.4 * dopr3

                    ' For "DN 110/75" the reducer centre lies 9.5 below the previous symbol's
                    ' bottom. That is the height the top of its small-end arc reaches.
                    Dim pt_vrh As Point3d = New Point3d(pt_insert1.X, pt_insert1.Y - visay_y, 0)
                    ' A reducer DN must contain "/", otherwise paR1(1) is out of range. "DN
                    ' 110/75" names the block "sISSvRedukcijaDN 11075".
                    Dim paR1() As String = strDN.Split("/")
                    Using t As Transaction = db.TransactionManager.StartTransaction
                        Dim pm As Point3d
                        pm = New Point3d(0, 0, 0)
                        bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        ' Reducer definitions are keyed by the two DN parts with the "/" removed.
                        ' A DN with more than one "/" contributes only its first two parts to the
                        ' name.
                        If bt.Has("sISSvRedukcija" & paR1(0) & paR1(1)) = False Then
                            bt.UpgradeOpen()
                            btr1 = New BlockTableRecord
                            btr1.Name = "sISSvRedukcija" & paR1(0) & paR1(1)
                            btr1.Explodable = False
                            bt.Add(btr1)
                            t.AddNewlyCreatedDBObject(btr1, True)
                            ' The reducer geometry mixes both sizes. The lower end uses dopr2, the
                            ' larger DN, and the upper arc uses dopr3, the smaller one.
                            Dim pp3, pp2, pp1, pr2 As Point3d
                            ' The distance reduces to 1.2*dopr2 under the insertion point, 4.125
                            ' for "DN 110/75".
                            pp3 = PolarPoint(pm, 4.71238898, 4.4 * dopr2 * sirGLAVE + 0.4 * dopr2 - (2.4 * dopr2 * sirGLAVE + 0.4 * dopr2))
                            ' pp2 is the top, 3.04*dopr3 above the centre, which is 9.5 for "DN
                            ' 110/75". pp1 lies one small radius below it, at 1.2*dopr3 or 3.75,
                            ' and is the lowest point of the arc.
                            pp2 = PolarPoint(pm, 1.57079633, 4.4 * dopr3 * sirGLAVE + 0.4 * dopr3)
                            pp1 = PolarPoint(pm, 1.57079633, 4.4 * dopr3 * sirGLAVE + 0.4 * dopr3 - (2.4 * dopr3 * sirGLAVE + 0.4 * dopr3))

                            ' The arc uses the smaller DN's socket radius, 5.75 for "DN 110/75",
                            ' and faces -Y like the cleanout's arc.
                            Dim arc1 As Arc = New Arc(pp2, 2.4 * dopr3 * sirGLAVE + 0.4 * dopr3, 3.14159266, 0)
                            arc1.Center = pp2
                            arc1.SetDatabaseDefaults(db)
                            arc1.ColorIndex = 50
                            btr1.AppendEntity(arc1)
                            ' pr2 and pr1 lie 1.84*dopr2 to each side of pp3. That is the socket
                            ' radius of the larger DN, 6.325 for "DN 110/75", and both lines meet
                            ' at pp1.
                            pr2 = PolarPoint(pp3, 3.14159265, 2.4 * dopr2 * sirGLAVE + 0.4 * dopr2)
                            Dim pr1 As Point3d = PolarPoint(pp3, 0, 2.4 * dopr2 * sirGLAVE + 0.4 * dopr2)

                            ' The two lines run from the wide ends pr2 and pr1 to the single point
                            ' pp1. This forms a taper from the larger DN at the bottom to the
                            ' smaller DN at the top.
                            Dim lin1 As Line = New Line(pr2, pp1)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            ' lin1 is reused for the second line. The first line is already owned
                            ' by the definition, so reassigning the variable does not remove it.
                            lin1 = New Line(pr1, pp1)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            Dim id2 As ObjectId = bt(btr1.Name)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSred_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"

                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                     OpenMode.ForWrite),
                                     BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        Else

                            Dim id2 As ObjectId = bt("sISSvRedukcija" & paR1(0) & paR1(1))
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSred_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"

                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                                           OpenMode.ForWrite),
                                                           BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        End If
                    End Using
                    ' This adds 1.2*dopr2, which is 4.125 for "DN 110/75", so 13.625 is added in
                    ' total.
                    visay_y = visay_y + 4.4 * dopr2 * sirGLAVE + 0.4 * dopr2 - (2.4 * dopr2 * sirGLAVE + 0.4 * dopr2)
                End If

            Next

            ' The upper stack starts Pa1(0) above pt_insert1, converted with the current culture.
            visay_y = Pa1(0)
            ' ind runs from br1 - 1 down to 1, so the triple next to the object is drawn first and
            ' each later one sits higher. With br1 of 0 or 1 the loop does not run.
            For i = 1 To br1 - 1
                ' ind counts down while i counts up. With br1 = 4 the passes read triples 3, 2 and
                ' 1, from the one nearest the object to the last triple in strP15.
                ind = br1 - i


                ' These are the same end-counted indexes as in the lower loop, with ind in place
                ' of i.
                strTIP = paR(UBound(paR) - (ind - 1) * 3 - 2)
                strDN = paR(UBound(paR) - (ind - 1) * 3 - 1)
                ' This DN table repeats the one in the lower loop. A size added to one must be
                ' added to the other, or the two halves of a stack will size the same DN
                ' differently.
                If strDN = "DN 32" Then
                    dopr1 = 2.5
                End If
                If strDN = "DN 50" Or strDN = "DN 56" Then
                    dopr1 = 2.8125
                End If
                If strDN = "DN 70" Or strDN = "DN 75" Or strDN = "DN 80" Then
                    dopr1 = 3.125
                End If
                If strDN = "DN 100" Or strDN = "DN 110" Then
                    dopr1 = 3.4375
                End If
                If strDN = "DN 125" Then
                    dopr1 = 3.90625
                End If
                If strDN = "DN 150" Or strDN = "DN 160" Then
                    dopr1 = 5
                End If
                If strDN = "DN 200" Then
                    dopr1 = 6.25
                End If
                If strDN = "DN 250" Then
                    dopr1 = 7.8125
                End If
                If strDN = "DN 40/32" Then
                    dopr2 = 2.65625
                    dopr3 = 2.5
                End If
                If strDN = "DN 50/40" Or strDN = "DN 56/40" Then
                    dopr2 = 2.8125
                    dopr3 = 2.65625
                End If
                If strDN = "DN 70/56" Or strDN = "DN 75/50" Or strDN = "DN 80/50" Then
                    dopr2 = 3.125
                    dopr3 = 2.8125
                End If
                If strDN = "DN 100/70" Or strDN = "DN 110/75" Or strDN = "DN 100/80" Then
                    dopr2 = 3.4375
                    dopr3 = 3.125
                End If
                If strDN = "DN 125/100" Or strDN = "DN 125/110" Then
                    dopr2 = 3.90625
                    dopr3 = 3.4375
                End If

                If strDN = "DN 150/125" Or strDN = "DN 160/125" Then
                    dopr2 = 5
                    dopr3 = 3.90625
                End If
                If strDN = "DN 200/150" Or strDN = "DN 200/160" Then
                    dopr2 = 6.25
                    dopr3 = 5
                End If
                If strDN = "DN 250/200" Then
                    dopr2 = 7.8125
                    dopr3 = 6.25
                End If
                'visinski pomak za shemu . na kraj-početak se dodaje 0.6 baze
                'Pa umnožait uduljinu cijevi.
                If strTIP = "Cijev" Then
                    ' Going up, the order is reversed from the lower stack. Half the length comes
                    ' first, so the plain end of the pipe meets the previous symbol and the socket
                    ' points up.
                    visay_y = visay_y + paR(UBound(paR) - (ind - 1) * 3) * 100 / 2

                    ' Upward Y is pt_insert1.Y plus visay_y. Pipes above the object use the same
                    ' rotation of π/2 and the same definitions as pipes below it.
                    Dim pt_vrh As Point3d = New Point3d(pt_insert1.X, pt_insert1.Y + visay_y, 0)
                    Dim pro As Double
                    Dim prom_s As String
                    Dim d1 As Double = paR(UBound(paR) - (ind - 1) * 3) * 100
                    pro = d1 / 2
                    ' For the same length and DN, the block name matches the one built in the
                    ' lower loop, so both loops share one definition.
                    prom_s = Math.Round(d1, 4).ToString
                    inda = Len(prom_s)
                    For j = 1 To inda
                        popm = Mid(prom_s, j, 1)
                        If popm = "." Or popm = "," Then
                            prom_s = Microsoft.VisualBasic.Left(prom_s, j - 1) & "_" & Microsoft.VisualBasic.Mid(prom_s, j + 1, inda - j)
                        End If
                    Next

                    Using t As Transaction = db.TransactionManager.StartTransaction
                        Dim pm As Point3d
                        pm = New Point3d(0, 0, 0)
                        bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        If bt.Has("sISSvcijev" & prom_s & strDN) = False Then
                            bt.UpgradeOpen()
                            btr1 = New BlockTableRecord
                            btr1.Name = "sISSvcijev" & prom_s & strDN
                            btr1.Explodable = False
                            bt.Add(btr1)
                            t.AddNewlyCreatedDBObject(btr1, True)
                            Dim pp3, pp2, pp1 As Point3d
                            pp3 = PolarPoint(pm, 3.14159265, paR(UBound(paR) - (ind - 1) * 3) * 100 / 2)
                            pp2 = PolarPoint(pm, 0, paR(UBound(paR) - (ind - 1) * 3) * 100 / 2)
                            pp1 = PolarPoint(pm, 0, paR(UBound(paR) - (ind - 1) * 3) * 100 / 2 + 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1)

                            ' For a DN listed in the table, the arc and line match those of the
                            ' lower loop. A pipe definition is then identical whichever loop
                            ' creates it first.
                            Dim arc1 As Arc = New Arc(pp1, 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1, 1.57079633, -1.57079633)
                            arc1.Center = pp1
                            arc1.SetDatabaseDefaults(db)
                            arc1.ColorIndex = 50
                            btr1.AppendEntity(arc1)
                            Dim lin1 As Line = New Line(pp3, pp2)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)


                            Dim id2 As ObjectId = bt(btr1.Name)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pro.ToString & ";0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1


                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"



                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                                               OpenMode.ForWrite),
                                                               BlockTableRecord)
                            btr.Origin = pm
                            blockRef.Rotation = 1.57079633 'smjer u N
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        Else

                            Dim id2 As ObjectId = bt("sISSvcijev" & prom_s & strDN)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)

                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, pro.ToString & ";0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Cijev"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISScijev_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1


                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"



                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                            OpenMode.ForWrite),
                                            BlockTableRecord)
                            btr.Origin = pm
                            blockRef.Rotation = 1.57079633 'smjer u N
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        End If
                    End Using
                    ' This is the second half plus the socket radius. For "DN 110" with length
                    ' "1.5" it adds 81.325, 156.325 in total, as below.
                    visay_y = visay_y + paR(UBound(paR) - (ind - 1) * 3) * 100 / 2 + 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1
                End If

                'revizija
                If strTIP = "Revizija" Then
                    ' Going up, the h - r part comes first and the full h afterwards.
                    visay_y = visay_y + 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1 - (2.4 * dopr1 * sirGLAVE + 0.4 * dopr1)

                    ' The centre lies h - r above the previous symbol's top. The bottom end of the
                    ' line reaches h - r below the centre, so it meets that symbol.
                    Dim pt_vrh As Point3d = New Point3d(pt_insert1.X, pt_insert1.Y + visay_y, 0)
                    Using t As Transaction = db.TransactionManager.StartTransaction
                        Dim pm As Point3d
                        pm = New Point3d(0, 0, 0)
                        bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        If bt.Has("sISSvRevizija" & strDN) = False Then
                            bt.UpgradeOpen()
                            btr1 = New BlockTableRecord
                            btr1.Name = "sISSvRevizija" & strDN
                            btr1.Explodable = False
                            bt.Add(btr1)
                            t.AddNewlyCreatedDBObject(btr1, True)
                            Dim pp3, pp2, pp1 As Point3d
                            ' The cleanout geometry repeats the lower loop's. Only the order of
                            ' the two offsets around the insert changes, so one definition serves
                            ' both directions, with the arc always on top.
                            pp3 = PolarPoint(pm, 4.71238898, 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1 - (2.4 * dopr1 * sirGLAVE + 0.4 * dopr1))
                            pp2 = PolarPoint(pm, 1.57079633, 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1)
                            pp1 = PolarPoint(pm, 1.57079633, 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1 - (2.4 * dopr1 * sirGLAVE + 0.4 * dopr1))

                            Dim arc1 As Arc = New Arc(pp2, 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1, 3.14159266, 0)
                            arc1.Center = pp2
                            arc1.SetDatabaseDefaults(db)
                            arc1.ColorIndex = 50
                            btr1.AppendEntity(arc1)
                            Dim lin1 As Line = New Line(pp3, pp1)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            Dim cir1 As New Circle
                            cir1.SetDatabaseDefaults(db)
                            cir1.Center = pm
                            cir1.Radius = 2.4 * dopr1 * sirGLAVE + 0.4 * dopr1
                            cir1.ColorIndex = 50
                            btr1.AppendEntity(cir1)

                            Dim id2 As ObjectId = bt(btr1.Name)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSrev_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"
                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                               OpenMode.ForWrite),
                               BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        Else

                            Dim id2 As ObjectId = bt("sISSvRevizija" & strDN)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "R"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSrev_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"

                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                              OpenMode.ForWrite),
                              BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        End If
                    End Using
                    ' Adding the full h brings visay_y to the arc ends at the cleanout's top. For
                    ' DN 110 the total is again 30.3875.
                    visay_y = visay_y + 4.4 * dopr1 * sirGLAVE + 2.3 * dopr1 + 0.4 * dopr1
                End If
                'redukcija
                If strTIP = "Redukcija" Then
                    ' Going up, a reducer adds 1.2*dopr2 first, 4.125 for "DN 110/75", and
                    ' 3.04*dopr3 afterwards.
                    visay_y = visay_y + 4.4 * dopr2 * sirGLAVE + 0.4 * dopr2 - (2.4 * dopr2 * sirGLAVE + 0.4 * dopr2)

                    ' For "DN 110/75" the centre sits 4.125 above the previous top, so the wide
                    ' ends pr2 and pr1 lie on it.
                    Dim pt_vrh As Point3d = New Point3d(pt_insert1.X, pt_insert1.Y + visay_y, 0)
                    ' The split runs again in this loop, and the same "/" requirement holds above
                    ' the object as below it.
                    Dim paR1() As String = strDN.Split("/")
                    Using t As Transaction = db.TransactionManager.StartTransaction
                        Dim pm As Point3d
                        pm = New Point3d(0, 0, 0)
                        bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        If bt.Has("sISSvRedukcija" & paR1(0) & paR1(1)) = False Then
                            bt.UpgradeOpen()
                            btr1 = New BlockTableRecord
                            btr1.Name = "sISSvRedukcija" & paR1(0) & paR1(1)
                            btr1.Explodable = False
                            bt.Add(btr1)
                            t.AddNewlyCreatedDBObject(btr1, True)
                            Dim pp3, pp2, pp1, pr2 As Point3d
                            ' The reducer geometry matches the lower loop, with the wide end at
                            ' the bottom in both directions. Above the object the taper narrows
                            ' away from it, and below the object it narrows toward it.
                            pp3 = PolarPoint(pm, 4.71238898, 4.4 * dopr2 * sirGLAVE + 0.4 * dopr2 - (2.4 * dopr2 * sirGLAVE + 0.4 * dopr2))
                            pp2 = PolarPoint(pm, 1.57079633, 4.4 * dopr3 * sirGLAVE + 0.4 * dopr3)
                            pp1 = PolarPoint(pm, 1.57079633, 4.4 * dopr3 * sirGLAVE + 0.4 * dopr3 - (2.4 * dopr3 * sirGLAVE + 0.4 * dopr3))

                            Dim arc1 As Arc = New Arc(pp2, 2.4 * dopr3 * sirGLAVE + 0.4 * dopr3, 3.14159266, 0)
                            arc1.Center = pp2
                            arc1.SetDatabaseDefaults(db)
                            arc1.ColorIndex = 50
                            btr1.AppendEntity(arc1)
                            pr2 = PolarPoint(pp3, 3.14159265, 2.4 * dopr2 * sirGLAVE + 0.4 * dopr2)
                            Dim pr1 As Point3d = PolarPoint(pp3, 0, 2.4 * dopr2 * sirGLAVE + 0.4 * dopr2)

                            Dim lin1 As Line = New Line(pr2, pp1)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            lin1 = New Line(pr1, pp1)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            Dim id2 As ObjectId = bt(btr1.Name)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSred_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"

                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                     OpenMode.ForWrite),
                                     BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        Else

                            Dim id2 As ObjectId = bt("sISSvRedukcija" & paR1(0) & paR1(1))
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Red"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sISSred_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"

                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                                           OpenMode.ForWrite),
                                                           BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        End If
                    End Using
                    ' Adding 3.04*dopr3 reaches the top of the small-end arc. That is 9.5 for "DN
                    ' 110/75", 13.625 in all.
                    visay_y = visay_y + 4.4 * dopr3 * sirGLAVE + 0.4 * dopr3
                End If
                ' Only the upper loop handles Z_kapa. A Z_kapa triple below the object is neither
                ' drawn nor counted in visay_y.
                If strTIP = "Z_kapa" Then
                    ' The cap offset is 0.4*dopr1*sirGLAVE, added before and after the insert. For
                    ' "DN 110" that is 0.825 each time.
                    visay_y = visay_y + 0.4 * dopr1 * sirGLAVE
                    ' The cap's lines start at the insertion point and rise only 0.24*dopr1. The
                    ' first offset therefore leaves a space of that size between the previous top
                    ' and the cap's base, and the second offset brings visay_y to the cap's upper
                    ' edge.
                    Dim pt_vrh As Point3d = New Point3d(pt_insert1.X, pt_insert1.Y + visay_y, 0)
                    Using t As Transaction = db.TransactionManager.StartTransaction
                        Dim pm As Point3d
                        pm = New Point3d(0, 0, 0)
                        bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                        ' Cap definitions are keyed by DN, for example "sMELREMEXOvkDN 110", with
                        ' a prefix different from the other symbol types.
                        If bt.Has("sMELREMEXOvk" & strDN) = False Then
                            bt.UpgradeOpen()
                            btr1 = New BlockTableRecord
                            btr1.Name = "sMELREMEXOvk" & strDN
                            btr1.Explodable = False
                            bt.Add(btr1)
                            t.AddNewlyCreatedDBObject(btr1, True)
                            ' pp3 and pp2 are the base corners 0.9*dopr1 to the right and left of
                            ' the origin, and pp1 and pp4 sit 0.24*dopr1 above them. pp5 and pp6
                            ' extend the base outward by 0.7*dopr1. The result is 3.2*dopr1 wide
                            ' overall, which is 11 for DN 110.
                            Dim pp3, pp2, pp1, pp4, pp5, pp6 As Point3d
                            ' The cap spans 0.9*dopr1 to each side, with 0.7*dopr1 ticks beyond.
                            ' For DN 110 these are 3.09375 and 2.40625.
                            pp3 = PolarPoint(pm, 0, 0.9 * dopr1)
                            pp2 = PolarPoint(pm, 3.141592653, 0.9 * dopr1)
                            pp1 = PolarPoint(pp3, 1.57079633, 0.4 * dopr1 * sirGLAVE)
                            Dim lin1 As Line = New Line(pp3, pp1)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            pp4 = PolarPoint(pp2, 1.57079633, 0.4 * dopr1 * sirGLAVE)
                            lin1 = New Line(pp2, pp4)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)

                            ' This is the top edge that joins the two upright sides.
                            lin1 = New Line(pp1, pp4)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            ' The ticks continue the base line outward. No line joins pp3 and pp2,
                            ' so the cap stays open at the bottom.
                            pp5 = PolarPoint(pp3, 0, 0.7 * dopr1)
                            lin1 = New Line(pp3, pp5)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)
                            pp6 = PolarPoint(pp2, 3.14159265, 0.7 * dopr1)
                            lin1 = New Line(pp2, pp6)
                            lin1.SetDatabaseDefaults(db)
                            lin1.ColorIndex = 50
                            btr1.AppendEntity(lin1)

                            Dim id2 As ObjectId = bt(btr1.Name)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            ' Cap inserts are tagged "Z" in slot 11.
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Z"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sMELREMEXOk_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"
                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                               OpenMode.ForWrite),
                               BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        Else

                            Dim id2 As ObjectId = bt("sMELREMEXOvk" & strDN)
                            Dim blockRef As BlockReference = New BlockReference(pt_vrh, id2)
                            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
                            If rat.Has("MELREMEXObjekt") = False Then
                                rat.UpgradeOpen()
                                Dim e100 As New RegAppTableRecord
                                e100.Name = "MELREMEXObjekt"
                                rat.Add(e100)
                                t.AddNewlyCreatedDBObject(e100, True)
                            End If
                            Dim values1(15) As TypedValue

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 1)

                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 2)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 3)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 4)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 5)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0;0"), 6)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, strDN), 7)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "Z"), 11)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "sMELREMEXOk_"), 12)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
                            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

                            Dim rb1 As New ResultBuffer(values1)
                            blockRef.XData = rb1
                            blockRef.SetDatabaseDefaults(db)
                            blockRef.Layer = "MELREMEX_SHEMA"

                            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                              OpenMode.ForWrite),
                              BlockTableRecord)
                            btr.Origin = pm
                            btr.AppendEntity(blockRef)
                            t.AddNewlyCreatedDBObject(blockRef, True)
                            t.Commit() '关闭事物处理
                        End If
                    End Using
                    ' After this second offset, visay_y is 0.48*dopr1 above where the cap's space
                    ' began, 1.65 for DN 110. Any triple drawn after the cap starts there.
                    visay_y = visay_y + 0.4 * dopr1 * sirGLAVE
                End If
            Next
        End If
        ' The object itself is inserted last, at pt_insert1, in its own transaction.
        Using t As Transaction = db.TransactionManager.StartTransaction
            ' The object's transaction reopens the block table read-only, because no definition is
            ' created here.
            bt = DirectCast(t.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
            ' strid must name a block definition already in the table. Nothing in this method
            ' creates it.
            Dim id2 As ObjectId = bt(strid)
            ' Unlike the label and the symbols, the object is inserted at pt_insert1 with its own
            ' Z.
            Dim blockRef As BlockReference = New BlockReference(pt_insert1, id2)
            Dim rat As RegAppTable = DirectCast(t.GetObject(db.RegAppTableId, OpenMode.ForRead), RegAppTable)
            ' The name is added here only if nothing earlier has registered it, in this call or in
            ' the drawing. One such case is strP15 being the sentinel, so that no symbol was
            ' drawn.
            If rat.Has("MELREMEXObjekt") = False Then
                rat.UpgradeOpen()
                Dim e100 As New RegAppTableRecord
                e100.Name = "MELREMEXObjekt"
                rat.Add(e100)
                t.AddNewlyCreatedDBObject(e100, True)
            End If
            Dim values1(15) As TypedValue

            ' The object's XData uses the same application name and sixteen-slot layout as the
            ' symbols, so the two kinds of insert differ only in the slot contents.
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "MELREMEXObjekt"), 0)
            ' Slots 1 to 11 take p1 to p11 in order. The symbols keep the DN in slot 7 and repeat
            ' p8, p9 and p10 in slots 8 to 10, so these positions must stay aligned.
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p1), 1)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p2), 2)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p3), 3)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p4), 4)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p5), 5)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p6), 6)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p7), 7)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p8), 8)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p9), 9)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p10), 10)
            ' p11 lands in slot 11, the slot where symbols carry their type tag.
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p11), 11)
            ' Slot 12 gets p12 with an "s" prefix. Slot 13 is always "0", and slots 14 and 15
            ' always hold the sentinel.
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "s" & p12), 12)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 14)
            values1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "MelremexObjekt"), 15)

            Dim rb1 As New ResultBuffer(values1)
            blockRef.XData = rb1
            ' Defaults before the layer, for the same reason as for the symbols.
            blockRef.SetDatabaseDefaults(db)
            ' If the layer is missing, this assignment throws and the Using block ends without
            ' Commit. The label and stack, already committed, then stay in the drawing without
            ' their object.
            blockRef.Layer = "MELREMEX_SHEMA"
            Dim btr As BlockTableRecord = DirectCast(t.GetObject(bt(BlockTableRecord.ModelSpace),
                                                               OpenMode.ForWrite),
                                                               BlockTableRecord)

            ' dblrot is in radians and turns only the object. The stack always stays vertical at
            ' pt_insert1.X.
            blockRef.Rotation = dblrot
            ' Both the append and the registration with the transaction are needed before Commit.
            ' Without AddNewlyCreatedDBObject the transaction would not take the new reference
            ' along.
            btr.AppendEntity(blockRef)
            t.AddNewlyCreatedDBObject(blockRef, True)
            ' The object joins the drawing only at this commit. The earlier commits for the label
            ' and the symbols are independent of it.
            t.Commit()
        End Using
    End Sub
End Module
