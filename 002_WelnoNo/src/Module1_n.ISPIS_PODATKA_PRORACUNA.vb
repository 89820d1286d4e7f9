Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module Module1_n
    ''' <summary>
    ''' Draws a calculation table for one drainage flow tag. The user picks a block reference, and
    ''' the routine reads the numbers stored on it as XData under up to four application names.
    ''' Depending on the method letter in the data, it then draws a framed table into model space at
    ''' a point the user picks. All of this happens in one transaction, and every early exit ends it
    ''' without Commit, so those exits leave the drawing unchanged.
    ''' </summary>
    Public Sub ISPIS_PODATKA_PRORACUNA()
        ' Each group of 25 strings below receives entries 1 to 25 of one XData record, in order. A
        ' shorter record leaves the remaining strings at "0", and entries after the 25th are
        ' ignored. The bsc_dana strings come from ISSproracun, bsc56 to bsc80 from ISSproracunK,
        ' the P strings from ISSproracunK1 and the G strings from ISSproracunK2.
        Dim G0 As String = "0"
        ' Every string in these groups starts as "0", so a slot that its record never reaches
        ' still converts to 0 when its group is turned into Double. G1 to G24 take entries 2 to 25
        ' of ISSproracunK2, and only the SAMING branch reads that record. Under the DIN and HRN EN
        ' methods the whole G group therefore keeps its starting values.
        Dim G1 As String = "0"
        Dim G2 As String = "0"
        Dim G3 As String = "0"
        Dim G4 As String = "0"
        Dim G5 As String = "0"
        Dim G6 As String = "0"
        Dim G7 As String = "0"
        Dim G8 As String = "0"
        Dim G9 As String = "0"
        Dim G10 As String = "0"
        Dim G11 As String = "0"
        Dim G12 As String = "0"
        Dim G13 As String = "0"
        Dim G14 As String = "0"
        Dim G15 As String = "0"
        Dim G16 As String = "0"
        Dim G17 As String = "0"
        Dim G18 As String = "0"
        Dim G19 As String = "0"
        Dim G20 As String = "0"
        Dim G21 As String = "0"
        Dim G22 As String = "0"
        Dim G23 As String = "0"
        Dim G24 As String = "0"
        ' Only the first 14 strings of a group get a numeric copy, one for each fixture row of the
        ' table.
        Dim G0f As Double = "0"
        ' Each Double here is initialised from the String literal "0". That implicit conversion
        ' compiles only with Option Strict Off and yields 0 in any culture. The value is
        ' overwritten when its group is converted, so the starting value matters only if that
        ' conversion is never reached.
        Dim G1f As Double = "0"
        Dim G2f As Double = "0"
        Dim G3f As Double = "0"
        Dim G4f As Double = "0"
        Dim G5f As Double = "0"
        Dim G6f As Double = "0"
        Dim G7f As Double = "0"
        Dim G8f As Double = "0"
        Dim G9f As Double = "0"
        Dim G10f As Double = "0"
        Dim G11f As Double = "0"
        Dim G12f As Double = "0"
        Dim G13f As Double = "0"

        ' P0 to P24 take entries 1 to 25 of ISSproracunK1, and only inside the SAMING branch. In
        ' the DIN and HRN EN branches that read never happens, so the P strings stay "0".
        Dim P0 As String = "0"
        Dim P1 As String = "0"
        Dim P2 As String = "0"
        Dim P3 As String = "0"
        Dim P4 As String = "0"
        Dim P5 As String = "0"
        Dim P6 As String = "0"
        Dim P7 As String = "0"
        Dim P8 As String = "0"
        Dim P9 As String = "0"
        Dim P10 As String = "0"
        Dim P11 As String = "0"
        Dim P12 As String = "0"
        Dim P13 As String = "0"
        Dim P14 As String = "0"
        Dim P15 As String = "0"
        Dim P16 As String = "0"
        Dim P17 As String = "0"
        Dim P18 As String = "0"
        Dim P19 As String = "0"
        Dim P20 As String = "0"
        Dim P21 As String = "0"
        Dim P22 As String = "0"
        Dim P23 As String = "0"
        Dim P24 As String = "0"
        ' P0f to P13f hold the numeric P values of the fourteen fixture rows. In the SAMING table
        ' each one is printed in its own column. It also multiplies the count and the matching G
        ' value in that row's Q.
        Dim P0f As Double = "0"
        Dim P1f As Double = "0"
        Dim P2f As Double = "0"
        Dim P3f As Double = "0"
        Dim P4f As Double = "0"
        Dim P5f As Double = "0"
        Dim P6f As Double = "0"
        Dim P7f As Double = "0"
        Dim P8f As Double = "0"
        Dim P9f As Double = "0"
        Dim P10f As Double = "0"
        Dim P11f As Double = "0"
        Dim P12f As Double = "0"
        Dim P13f As Double = "0"

        ' bsc56 to bsc80 take entries 1 to 25 of ISSproracunK. bsc56 pairs with bsc_dana0, bsc57
        ' with bsc_dana1, and so on up to bsc69 with bsc_dana13. A fixture row multiplies the two
        ' members of its pair.
        Dim bsc56 As String = "0"
        Dim bsc57 As String = "0"
        Dim bsc58 As String = "0"
        Dim bsc59 As String = "0"
        Dim bsc60 As String = "0"
        Dim bsc61 As String = "0"
        Dim bsc62 As String = "0"
        Dim bsc63 As String = "0"
        Dim bsc64 As String = "0"
        Dim bsc65 As String = "0"
        Dim bsc66 As String = "0"
        Dim bsc67 As String = "0"
        Dim bsc68 As String = "0"
        Dim bsc69 As String = "0"
        Dim bsc70 As String = "0"
        Dim bsc71 As String = "0"
        Dim bsc72 As String = "0"
        Dim bsc73 As String = "0"
        Dim bsc74 As String = "0"
        Dim bsc75 As String = "0"
        Dim bsc76 As String = "0"
        Dim bsc77 As String = "0"
        Dim bsc78 As String = "0"
        Dim bsc79 As String = "0"
        Dim bsc80 As String = "0"
        ' The numeric unit values feed the per-row product of count times unit value. In the DIN
        ' and HRN EN branches they also feed the running total printed in the first summary row.
        ' In the SAMING table the same product is printed in each fixture row.
        Dim bsc56f As Double = "0"
        Dim bsc57f As Double = "0"
        Dim bsc58f As Double = "0"
        Dim bsc59f As Double = "0"
        Dim bsc60f As Double = "0"
        Dim bsc61f As Double = "0"
        Dim bsc62f As Double = "0"
        Dim bsc63f As Double = "0"
        Dim bsc64f As Double = "0"
        Dim bsc65f As Double = "0"
        Dim bsc66f As Double = "0"
        Dim bsc67f As Double = "0"
        Dim bsc68f As Double = "0"
        Dim bsc69f As Double = "0"

        ' Slots 0 to 13 of this group are the fourteen fixture counts. Slot 16 is the position
        ' text in the title, 17 the method letter, 18 the total flow, 19 the pipe size, 20 the
        ' sanitary flow and 24 the drained area. Slot n always holds entry n + 1 of the
        ' ISSproracun record, so inserting a value into that record shifts every later slot.
        Dim bsc_dana0 As String = "0"
        Dim bsc_dana1 As String = "0"
        Dim bsc_dana2 As String = "0"
        Dim bsc_dana3 As String = "0"
        Dim bsc_dana4 As String = "0"
        Dim bsc_dana5 As String = "0"
        Dim bsc_dana6 As String = "0"
        Dim bsc_dana7 As String = "0"
        Dim bsc_dana8 As String = "0"
        Dim bsc_dana9 As String = "0"
        Dim bsc_dana10 As String = "0"
        Dim bsc_dana11 As String = "0"
        Dim bsc_dana12 As String = "0"
        Dim bsc_dana13 As String = "0"
        Dim bsc_dana14 As String = "0"
        Dim bsc_dana15 As String = "0"
        Dim bsc_dana16 As String = "0"
        Dim bsc_dana17 As String = "0"
        Dim bsc_dana18 As String = "0"
        Dim bsc_dana19 As String = "0"
        Dim bsc_dana20 As String = "0"
        Dim bsc_dana21 As String = "0"
        Dim bsc_dana22 As String = "0"
        Dim bsc_dana23 As String = "0"
        Dim bsc_dana24 As String = "0"
        ' The numeric counts are used in three ways. They are summed into tlo_zbir, turned back
        ' into text as out_Fz to decide whether a fixture row is drawn, and multiplied by the unit
        ' value and, in SAMING, by the P and G values.
        Dim bsc_dana0f As Double = "0"
        Dim bsc_dana1f As Double = "0"
        Dim bsc_dana2f As Double = "0"
        Dim bsc_dana3f As Double = "0"
        Dim bsc_dana4f As Double = "0"
        Dim bsc_dana5f As Double = "0"
        Dim bsc_dana6f As Double = "0"
        Dim bsc_dana7f As Double = "0"
        Dim bsc_dana8f As Double = "0"
        Dim bsc_dana9f As Double = "0"
        Dim bsc_dana10f As Double = "0"
        Dim bsc_dana11f As Double = "0"
        Dim bsc_dana12f As Double = "0"
        Dim bsc_dana13f As Double = "0"
        Dim bsc_dana15f As Double = "0"

        ' The command works on the active document only, and its editor is used for every prompt.
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        ' db is the drawing database of the active document. The block table, the registered
        ' application table and model space are all opened from it through the single transaction
        ' below, so their changes are committed or dropped together.
        Dim db As Database = doc.Database
        ' The prompt text starts with vbLf so that it begins on a fresh line of the command line
        ' instead of running on after earlier output.
        Dim peo As New PromptEntityOptions(vbLf & "Oznacite oznaku protoka:")
        ' ed is used only for the entity pick. The later point prompts go through doc.Editor, the
        ' editor of the same document.
        Dim ed As Editor = doc.Editor
        ' SetRejectMessage has to be called before AddAllowedClass. The AutoCAD API refuses an
        ' allowed-class filter on prompt options that have no reject message yet.
        peo.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        ' Passing True lets only BlockReference itself through the filter, not classes derived
        ' from it.
        peo.AddAllowedClass(GetType(BlockReference), True)
        ' preh is late-bound, so preh.status and preh.objectid are resolved at run time, which
        ' needs Option Strict Off for this file.
        Dim preh As Object = ed.GetEntity(peo)
        ' Only an OK pick does anything. Cancel and Error reach empty cases, and any other status
        ' matches no case, so no transaction is started.
        Select Case preh.status
            ' Only this case starts the transaction. From here on, preh.objectid identifies the
            ' picked entity, and the filter set on peo admitted only BlockReference objects at
            ' pick time.
            Case PromptStatus.OK
                ' Start a transaction
                Using acTrans As Transaction = db.TransactionManager.StartTransaction()
                    ' Open the Block table for read
                    Dim acBlkTbl As BlockTable
                    ' GetObject returns a DBObject, and assigning it to a BlockTable variable is
                    ' an implicit narrowing cast that Option Strict Off allows. The block table is
                    ' opened only for read, because it serves just to look up the model space
                    ' record by its name.
                    acBlkTbl = acTrans.GetObject(db.BlockTableId, OpenMode.ForRead)
                    ' Open the Block table record Model space for write
                    Dim acBlkTblRec As BlockTableRecord
                    ' Model space is opened for write because every line and text of the table is
                    ' appended to it. The table always goes into model space, whatever space the
                    ' user is working in.
                    acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                    ' ent is typed as the Entity base class, which already offers
                    ' GetXDataForApplication and ObjectId. The TypeOf test below checks for
                    ' BlockReference, but nothing specific to a block reference is used
                    ' afterwards, so no cast is made.
                    Dim ent As Autodesk.AutoCAD.DatabaseServices.Entity
                    ' ObjectId.GetObject opens through the top transaction, which is acTrans at
                    ' this point, so ent must only be used inside this Using block. Nothing is
                    ' written to the tag; its XData is only read.
                    ent = preh.objectid.getobject(OpenMode.ForRead)
                    ' If the picked entity were not a block reference, the whole body including
                    ' Commit would be skipped and the transaction would end uncommitted.
                    If TypeOf ent Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then
                        ' The picked tag is stored outside this method before any XData is
                        ' checked. It is therefore set even when the routine later returns because
                        ' data is missing.
                        odabir_odvoda_id = ent.ObjectId
                        Dim acRegAppTbl As RegAppTable
                        ' The registered application table is first opened for read here. Each of
                        ' the four registration checks in this routine fetches it again through
                        ' acTrans, so a later check sees any name added earlier in the same run.
                        acRegAppTbl = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                        ' The application name is added to the registered application table when
                        ' the drawing does not have it yet. A tag can only carry XData under a
                        ' registered name, so in that case the read below finds nothing and the
                        ' routine returns. That return disposes the transaction without Commit, so
                        ' the new table record is discarded again.
                        If acRegAppTbl.Has("ISSproracun") = False Then
                            ' UpgradeOpen switches the already opened table from read to write,
                            ' which Add requires. It runs only when the name is absent, so a
                            ' drawing that already has every name never has this table opened for
                            ' write by this routine.
                            acRegAppTbl.UpgradeOpen()
                            ' The new RegAppTableRecord needs only its Name before it is added.
                            ' That name must match, character for character, the string used in
                            ' the Has check and in GetXDataForApplication.
                            Dim acRegAppTblRec As New RegAppTableRecord
                            acRegAppTblRec.Name = "ISSproracun"
                            acRegAppTbl.Add(acRegAppTblRec)
                            ' AddNewlyCreatedDBObject hands the new record to acTrans, so it is
                            ' committed or discarded with the rest of the transaction. Every lines
                            ' and text created later in this routine goes through the same call
                            ' right after it is appended.
                            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                        End If
                        ' GetXDataForApplication returns only the XData of this one application
                        ' name. Data written by other applications on the same tag does not shift
                        ' the positions counted below.
                        Dim rb As ResultBuffer = ent.GetXDataForApplication("ISSproracun")

                        ' If the object has no XData attached then "rb" will be Nothing - this will cause error if we try to
                        ' iterate so we'll just check for Nothing
                        If rb Is Nothing Then
                            ' Disposing the transaction without Commit aborts it. Every
                            ' missing-data exit uses this to undo what the transaction has done so
                            ' far, including a registered application name added above. The
                            ' enclosing Using block disposes acTrans again on the way out.
                            acRegAppTbl.Dispose()
                            acTrans.Dispose()
                            Return
                        End If

                        ' ci starts at 0, the default for an Integer, and counts positions in the
                        ' buffer. It is set back to 0 before each later record is read.
                        Dim ci As Integer
                        ' tv holds one entry at a time. Each TypedValue pairs a group code with a
                        ' value, and only the value is kept, as text from ToString. A real number
                        ' stored in the XData is therefore formatted by the current culture at
                        ' this point and already carries the local decimal separator, while a
                        ' value stored as a string arrives exactly as written.
                        Dim tv As TypedValue
                        ' The loop walks every entry of the record. Entries after the 25th data
                        ' value still advance ci but match none of the tests, so they are dropped
                        ' without error.
                        For Each tv In rb
                            ' Position 0 is skipped because the first TypedValue returned for an
                            ' application is the application name itself, with group code 1001.
                            ' Data values start at position 1, so entry n of the record ends up in
                            ' bsc_dana(n - 1).
                            If ci = 1 Then
                                ' Example: a record holding the application name followed by 2, 0
                                ' and 1 sets bsc_dana0 = "2" at ci = 1, bsc_dana1 = "0" at ci = 2
                                ' and bsc_dana2 = "1" at ci = 3, and bsc_dana3 to bsc_dana24 keep
                                ' "0". That tag gets a "WC SKOLJKA" row with count 2 followed
                                ' directly by a "BIDE" row with count 1, with no "PISOAR" row
                                ' between them.
                                bsc_dana0 = tv.Value.ToString
                            End If
                            If ci = 2 Then
                                bsc_dana1 = tv.Value.ToString
                            End If
                            If ci = 3 Then
                                bsc_dana2 = tv.Value.ToString
                            End If
                            If ci = 4 Then
                                bsc_dana3 = tv.Value.ToString
                            End If
                            If ci = 5 Then
                                bsc_dana4 = tv.Value.ToString
                            End If
                            If ci = 6 Then
                                bsc_dana5 = tv.Value.ToString
                            End If
                            If ci = 7 Then
                                bsc_dana6 = tv.Value.ToString
                            End If
                            If ci = 8 Then
                                bsc_dana7 = tv.Value.ToString
                            End If
                            If ci = 9 Then
                                bsc_dana8 = tv.Value.ToString
                            End If
                            If ci = 10 Then
                                bsc_dana9 = tv.Value.ToString
                            End If
                            If ci = 11 Then
                                bsc_dana10 = tv.Value.ToString
                            End If
                            If ci = 12 Then
                                bsc_dana11 = tv.Value.ToString
                            End If
                            If ci = 13 Then
                                bsc_dana12 = tv.Value.ToString
                            End If
                            If ci = 14 Then
                                ' Entry 14 fills bsc_dana13, the last of the fourteen fixture
                                ' counts, which drives the "KONDENZAT" row. From entry 15 on, the
                                ' record holds no fixture counts.
                                bsc_dana13 = tv.Value.ToString
                            End If
                            If ci = 15 Then
                                bsc_dana14 = tv.Value.ToString
                            End If
                            If ci = 16 Then
                                bsc_dana15 = tv.Value.ToString
                            End If
                            If ci = 17 Then
                                ' Entry 17 fills bsc_dana16, the text placed after "POZICIJA " in
                                ' every title. It goes through the separator rewrite together with
                                ' the numbers, so a "." or "," inside it is swapped as well before
                                ' it is printed.
                                bsc_dana16 = tv.Value.ToString
                            End If
                            If ci = 18 Then
                                ' Entry 18 fills bsc_dana17, the method letter tested below. The
                                ' test uses VB's = on strings, which is case-sensitive under the
                                ' default Option Compare Binary, so a stored "d" would select no
                                ' table.
                                bsc_dana17 = tv.Value.ToString
                            End If
                            If ci = 19 Then
                                ' Entry 19 fills bsc_dana18. It is printed as the total flow and
                                ' is also the starting figure of both the rain flow and the
                                ' intensity.
                                bsc_dana18 = tv.Value.ToString
                            End If
                            If ci = 20 Then
                                ' Entry 20 fills bsc_dana19. It is printed after "DN " in the last
                                ' summary row and is never converted to a number, so any text is
                                ' accepted there.
                                bsc_dana19 = tv.Value.ToString
                            End If
                            If ci = 21 Then
                                ' Entry 21 fills bsc_dana20. It is printed as the sanitary flow
                                ' and subtracted from bsc_dana18 to get the rain flow.
                                bsc_dana20 = tv.Value.ToString
                            End If
                            If ci = 22 Then
                                bsc_dana21 = tv.Value.ToString
                            End If
                            If ci = 23 Then
                                bsc_dana22 = tv.Value.ToString
                            End If
                            If ci = 24 Then
                                bsc_dana23 = tv.Value.ToString
                            End If
                            If ci = 25 Then
                                ' Entry 25 fills bsc_dana24. It is printed with " ha" and is the
                                ' divisor of the intensity. A record with only 24 data entries
                                ' leaves it at "0", which the intensity row turns into an
                                ' intensity of 0.
                                bsc_dana24 = tv.Value.ToString
                            End If
                            ' ci advances on every entry, including the skipped application name,
                            ' so the slot a value lands in depends only on its position in the
                            ' record.
                            ci = ci + 1
                        Next
                        ' separator is formatted with the current culture only to find that culture's
                        ' decimal separator: as text, the second character of 0.6 is either "." or
                        ' ",". The value 0.6 is used for nothing else.
                        Dim separator As Double = 0.6
                        ' The stored numbers may use either "." or "," as the decimal separator.
                        ' Each string is rewritten to the separator of the current culture because
                        ' the implicit String to Double conversions below parse with the current
                        ' culture. Example: under a culture that writes 0.6, "1,5" becomes "1.5"
                        ' and converts to 1.5; left as it was, it would not be read as 1.5. A
                        ' culture whose separator is neither "." nor "," gets no rewrite.
                        If Mid(separator.ToString, 2, 1) = "." Then
                            ' String.Replace returns a new string and leaves the old one
                            ' unchanged, which is why each result is assigned back. A value that
                            ' contains no comma comes back equal, so the step leaves whole numbers
                            ' such as "3" untouched.
                            bsc_dana0 = bsc_dana0.Replace(",", ".")
                            bsc_dana1 = bsc_dana1.Replace(",", ".")
                            bsc_dana2 = bsc_dana2.Replace(",", ".")
                            bsc_dana3 = bsc_dana3.Replace(",", ".")
                            bsc_dana4 = bsc_dana4.Replace(",", ".")
                            bsc_dana5 = bsc_dana5.Replace(",", ".")
                            bsc_dana6 = bsc_dana6.Replace(",", ".")
                            bsc_dana7 = bsc_dana7.Replace(",", ".")
                            bsc_dana8 = bsc_dana8.Replace(",", ".")
                            bsc_dana9 = bsc_dana9.Replace(",", ".")
                            bsc_dana10 = bsc_dana10.Replace(",", ".")
                            bsc_dana11 = bsc_dana11.Replace(",", ".")
                            bsc_dana12 = bsc_dana12.Replace(",", ".")
                            bsc_dana13 = bsc_dana13.Replace(",", ".")
                            bsc_dana14 = bsc_dana14.Replace(",", ".")
                            bsc_dana15 = bsc_dana15.Replace(",", ".")
                            bsc_dana16 = bsc_dana16.Replace(",", ".")
                            bsc_dana17 = bsc_dana17.Replace(",", ".")
                            bsc_dana18 = bsc_dana18.Replace(",", ".")
                            bsc_dana19 = bsc_dana19.Replace(",", ".")
                            bsc_dana20 = bsc_dana20.Replace(",", ".")
                            bsc_dana21 = bsc_dana21.Replace(",", ".")
                            bsc_dana22 = bsc_dana22.Replace(",", ".")
                            bsc_dana23 = bsc_dana23.Replace(",", ".")
                            bsc_dana24 = bsc_dana24.Replace(",", ".")
                        End If
                        ' This is the mirror case for cultures that write decimals with a comma.
                        ' For any one culture, only one of the two rewrite blocks can run.
                        If Mid(separator.ToString, 2, 1) = "," Then
                            ' Example under a comma culture: "0.75" becomes "0,75" and converts to
                            ' 0.75, while "2" has no separator and passes unchanged. A real that
                            ' ToString already formatted as "0,75" is also left as it is.
                            bsc_dana0 = bsc_dana0.Replace(".", ",")
                            bsc_dana1 = bsc_dana1.Replace(".", ",")
                            bsc_dana2 = bsc_dana2.Replace(".", ",")
                            bsc_dana3 = bsc_dana3.Replace(".", ",")
                            bsc_dana4 = bsc_dana4.Replace(".", ",")
                            bsc_dana5 = bsc_dana5.Replace(".", ",")
                            bsc_dana6 = bsc_dana6.Replace(".", ",")
                            bsc_dana7 = bsc_dana7.Replace(".", ",")
                            bsc_dana8 = bsc_dana8.Replace(".", ",")
                            bsc_dana9 = bsc_dana9.Replace(".", ",")
                            bsc_dana10 = bsc_dana10.Replace(".", ",")
                            bsc_dana11 = bsc_dana11.Replace(".", ",")
                            bsc_dana12 = bsc_dana12.Replace(".", ",")
                            bsc_dana13 = bsc_dana13.Replace(".", ",")
                            bsc_dana14 = bsc_dana14.Replace(".", ",")
                            bsc_dana15 = bsc_dana15.Replace(".", ",")
                            bsc_dana16 = bsc_dana16.Replace(".", ",")
                            bsc_dana17 = bsc_dana17.Replace(".", ",")
                            bsc_dana18 = bsc_dana18.Replace(".", ",")
                            bsc_dana19 = bsc_dana19.Replace(".", ",")
                            bsc_dana20 = bsc_dana20.Replace(".", ",")
                            bsc_dana21 = bsc_dana21.Replace(".", ",")
                            bsc_dana22 = bsc_dana22.Replace(".", ",")
                            bsc_dana23 = bsc_dana23.Replace(".", ",")
                            bsc_dana24 = bsc_dana24.Replace(".", ",")
                        End If

                        ' These assignments convert with the current culture after the separator
                        ' rewrite. A non-numeric entry ends the command with an exception here,
                        ' before any point prompt, and the Using block rolls the transaction back
                        ' so nothing is drawn. The same holds for every later group that is
                        ' converted to Double.
                        bsc_dana0f = bsc_dana0
                        ' The implicit conversion runs through the VB runtime with the current
                        ' culture. An entry that is empty or is not a number cannot be converted
                        ' and raises an exception.
                        bsc_dana1f = bsc_dana1
                        bsc_dana2f = bsc_dana2
                        bsc_dana3f = bsc_dana3
                        bsc_dana4f = bsc_dana4
                        bsc_dana5f = bsc_dana5
                        bsc_dana6f = bsc_dana6
                        bsc_dana7f = bsc_dana7
                        bsc_dana8f = bsc_dana8
                        bsc_dana9f = bsc_dana9
                        bsc_dana10f = bsc_dana10
                        bsc_dana11f = bsc_dana11
                        bsc_dana12f = bsc_dana12
                        bsc_dana13f = bsc_dana13
                        ' bsc_dana15 is converted as well, so entry 16 of the record must also be
                        ' numeric for the command to get past this point.
                        bsc_dana15f = bsc_dana15

                        ' tlo_zbir is the total fixture count over the 14 fixture slots. It only
                        ' decides whether the column headings are drawn. A tag with no fixtures
                        ' still gets a table with its title, an empty heading row, the summary
                        ' rows and the rain values. Example: 2 WCs and 3 basins give 5.
                        Dim tlo_zbir As Double = bsc_dana0f + bsc_dana1f + bsc_dana2f + bsc_dana3f + bsc_dana4f + bsc_dana5f + bsc_dana6f + bsc_dana7f + bsc_dana8f + bsc_dana9f + bsc_dana10f + bsc_dana11f + bsc_dana12f + bsc_dana13f

                        Dim acRegAppTbl5 As RegAppTable
                        ' This is the same register-if-missing step as for ISSproracun. The unit
                        ' values and the q in the title come from this second record.
                        acRegAppTbl5 = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                        If acRegAppTbl5.Has("ISSproracunK") = False Then
                            acRegAppTbl5.UpgradeOpen()
                            Dim acRegAppTblRec5 As New RegAppTableRecord
                            acRegAppTblRec5.Name = "ISSproracunK"
                            acRegAppTbl5.Add(acRegAppTblRec5)
                            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec5, True)
                        End If

                        'Slijedi kod koji dohvaca vrijednosti upisanih Xdata podataka
                        ci = 0
                        ' Every method needs both ISSproracun and ISSproracunK. A tag without
                        ' either ends the command with nothing drawn.
                        Dim rb5 As ResultBuffer = ent.GetXDataForApplication("ISSproracunK")

                        ' If the object has no XData attached then "rb5" will be Nothing - this will cause error if we try to
                        ' iterate so we'll just check for Nothing
                        If rb5 Is Nothing Then
                            ' This exit matches the ISSproracun one. The transaction is disposed
                            ' without Commit, so any application name registered in this run,
                            ' ISSproracun included, is dropped again and nothing is drawn. The
                            ' picked tag's ObjectId has still been stored in odabir_odvoda_id.
                            acRegAppTbl5.Dispose()
                            acTrans.Dispose()
                            Return
                        End If
                        ' ISSproracunK is read the same way. bsc56 to bsc69 hold the per-fixture
                        ' unit values in the same fixture order as the counts in bsc_dana0 to
                        ' bsc_dana13, and bsc70 is the q printed in the DIN and HRN EN titles.
                        For Each tv5 As TypedValue In rb5
                            ' Example: a record holding the name followed by 6 and 0.5 gives bsc56
                            ' = "6" and bsc57 = "0.5", and bsc58 to bsc80 keep "0". With counts of
                            ' 2 and 3 in bsc_dana0 and bsc_dana1, the first two fixture rows print
                            ' products 12 and 1.5.
                            If ci = 1 Then
                                bsc56 = tv5.Value.ToString
                            End If
                            If ci = 2 Then
                                bsc57 = tv5.Value.ToString
                            End If
                            If ci = 3 Then
                                bsc58 = tv5.Value.ToString
                            End If
                            If ci = 4 Then
                                bsc59 = tv5.Value.ToString
                            End If
                            If ci = 5 Then
                                bsc60 = tv5.Value.ToString
                            End If
                            If ci = 6 Then
                                bsc61 = tv5.Value.ToString
                            End If
                            If ci = 7 Then
                                bsc62 = tv5.Value.ToString
                            End If
                            If ci = 8 Then
                                bsc63 = tv5.Value.ToString
                            End If
                            If ci = 9 Then
                                bsc64 = tv5.Value.ToString
                            End If
                            If ci = 10 Then
                                bsc65 = tv5.Value.ToString
                            End If
                            If ci = 11 Then
                                bsc66 = tv5.Value.ToString
                            End If
                            If ci = 12 Then
                                bsc67 = tv5.Value.ToString
                            End If
                            If ci = 13 Then
                                bsc68 = tv5.Value.ToString
                            End If
                            If ci = 14 Then
                                bsc69 = tv5.Value.ToString
                            End If
                            If ci = 15 Then
                                ' Entry 15 fills bsc70, the q shown in the DIN and HRN EN titles.
                                ' The SAMING title leaves it out.
                                bsc70 = tv5.Value.ToString
                            End If
                            If ci = 16 Then
                                bsc71 = tv5.Value.ToString
                            End If
                            If ci = 17 Then
                                bsc72 = tv5.Value.ToString
                            End If
                            If ci = 18 Then
                                bsc73 = tv5.Value.ToString
                            End If
                            If ci = 19 Then
                                bsc74 = tv5.Value.ToString
                            End If
                            If ci = 20 Then
                                bsc75 = tv5.Value.ToString
                            End If
                            If ci = 21 Then
                                bsc76 = tv5.Value.ToString
                            End If
                            If ci = 22 Then
                                bsc77 = tv5.Value.ToString
                            End If
                            If ci = 23 Then
                                bsc78 = tv5.Value.ToString
                            End If
                            If ci = 24 Then
                                bsc79 = tv5.Value.ToString
                            End If
                            If ci = 25 Then
                                bsc80 = tv5.Value.ToString
                            End If
                            ci = ci + 1
                        Next
                        ' The ISSproracunK strings get the same rewrite, driven by the same probe
                        ' value. Both records are therefore brought to one separator before either
                        ' is converted.
                        If Mid(separator.ToString, 2, 1) = "." Then
                            bsc56 = bsc56.Replace(",", ".")
                            bsc57 = bsc57.Replace(",", ".")
                            bsc58 = bsc58.Replace(",", ".")
                            bsc59 = bsc59.Replace(",", ".")
                            bsc60 = bsc60.Replace(",", ".")
                            bsc61 = bsc61.Replace(",", ".")
                            bsc62 = bsc62.Replace(",", ".")
                            bsc63 = bsc63.Replace(",", ".")
                            bsc64 = bsc64.Replace(",", ".")
                            bsc65 = bsc65.Replace(",", ".")
                            bsc66 = bsc66.Replace(",", ".")
                            bsc67 = bsc67.Replace(",", ".")
                            bsc68 = bsc68.Replace(",", ".")
                            bsc69 = bsc69.Replace(",", ".")
                            bsc70 = bsc70.Replace(",", ".")
                            bsc71 = bsc71.Replace(",", ".")
                            bsc72 = bsc72.Replace(",", ".")
                            bsc73 = bsc73.Replace(",", ".")
                            bsc74 = bsc74.Replace(",", ".")
                            bsc75 = bsc75.Replace(",", ".")
                            bsc76 = bsc76.Replace(",", ".")
                            bsc77 = bsc77.Replace(",", ".")
                            bsc78 = bsc78.Replace(",", ".")
                            bsc79 = bsc79.Replace(",", ".")
                            bsc80 = bsc80.Replace(",", ".")
                        End If
                        ' This comma-culture rewrite covers all 25 strings of the group, including
                        ' bsc70, which is printed rather than converted.
                        If Mid(separator.ToString, 2, 1) = "," Then
                            bsc56 = bsc56.Replace(".", ",")
                            bsc57 = bsc57.Replace(".", ",")
                            bsc58 = bsc58.Replace(".", ",")
                            bsc59 = bsc59.Replace(".", ",")
                            bsc60 = bsc60.Replace(".", ",")
                            bsc61 = bsc61.Replace(".", ",")
                            bsc62 = bsc62.Replace(".", ",")
                            bsc63 = bsc63.Replace(".", ",")
                            bsc64 = bsc64.Replace(".", ",")
                            bsc65 = bsc65.Replace(".", ",")
                            bsc66 = bsc66.Replace(".", ",")
                            bsc67 = bsc67.Replace(".", ",")
                            bsc68 = bsc68.Replace(".", ",")
                            bsc69 = bsc69.Replace(".", ",")
                            bsc70 = bsc70.Replace(".", ",")
                            bsc71 = bsc71.Replace(".", ",")
                            bsc72 = bsc72.Replace(".", ",")
                            bsc73 = bsc73.Replace(".", ",")
                            bsc74 = bsc74.Replace(".", ",")
                            bsc75 = bsc75.Replace(".", ",")
                            bsc76 = bsc76.Replace(".", ",")
                            bsc77 = bsc77.Replace(".", ",")
                            bsc78 = bsc78.Replace(".", ",")
                            bsc79 = bsc79.Replace(".", ",")
                            bsc80 = bsc80.Replace(".", ",")
                        End If

                        ' Only bsc56 to bsc69 are converted; bsc70 to bsc80 stay text. bsc70 goes
                        ' into the title as stored, after the separator rewrite.
                        bsc56f = bsc56
                        ' A non-numeric or empty unit value among entries 1 to 14 stops the
                        ' command here, before any point prompt. Entries 15 to 25 are not
                        ' converted, so they may hold any text.
                        bsc57f = bsc57
                        bsc58f = bsc58
                        bsc59f = bsc59
                        bsc60f = bsc60
                        bsc61f = bsc61
                        bsc62f = bsc62
                        bsc63f = bsc63
                        bsc64f = bsc64
                        bsc65f = bsc65
                        bsc66f = bsc66
                        bsc67f = bsc67
                        bsc68f = bsc68
                        bsc69f = bsc69

                        ' bsc_dana17 selects the method and has to be exactly "D", "S" or "H". The
                        ' three branches are separate Ifs on the same value, so at most one of
                        ' them runs. Any other value draws nothing, but the routine still reaches
                        ' Commit, so application names registered above stay in the drawing.
                        If bsc_dana17 = "D" Or bsc_dana17 = "S" Or bsc_dana17 = "H" Then
                            ' At this point every numeric value the DIN table needs is ready. This
                            ' branch only asks for a point and draws; it does not read the tag
                            ' again.
                            If bsc_dana17 = "D" Then ' DIN 1986
                                ' The prompt text is set through Message after construction. The
                                ' leading vbLf again starts it on a new command-line line.
                                Dim ppo As New PromptPointOptions("")
                                ppo.Message = vbLf & "Oznacite gornju lijevu tocku ubacaja izracuna: "
                                ' With UseBasePoint set to False, the pick shows no rubber-band
                                ' line from an earlier point.
                                ppo.UseBasePoint = False
                                ' The point is read before its status is checked, but ishodiste is only
                                ' used after the Cancel test below. Only X and Y are kept, so the
                                ' table is always drawn at Z = 0 whatever the elevation of the
                                ' picked point.
                                Dim ppr As PromptPointResult = doc.Editor.GetPoint(ppo)
                                Dim odabrana_tocka As Point3d = ppr.Value
                                Dim ishodiste As Point3d = New Point3d(odabrana_tocka.X, odabrana_tocka.Y, 0)
                                ' Exit Sub leaves the Using block, which disposes the transaction
                                ' without Commit. A cancelled point prompt therefore draws
                                ' nothing.
                                If ppr.Status = PromptStatus.Cancel Then
                                    Exit Sub
                                End If
                                ' The title band is a 1400 by 50 rectangle below the picked point,
                                ' provided kut0 runs along +X and kut270 along -Y, as the explicit
                                ' Y offsets of the text rows below require. ishodiste is its top-left
                                ' corner, red_gore_lijevo the bottom-left, naslov_gore_desno the top-right and
                                ' naslov_dolje_desno the bottom-right. red_gore_lijevo is also the running
                                ' top-left corner of the next table row, so its start value
                                ' decides where row 0 begins.
                                Dim red_gore_lijevo As Point3d = PolarPoint(ishodiste, kut270, 50)
                                Dim naslov_gore_desno As Point3d = PolarPoint(ishodiste, kut0, 1400)
                                Dim naslov_dolje_desno As Point3d = PolarPoint(naslov_gore_desno, kut270, 50)
                                ' new_line_1 is the top edge of the title band. It runs from the
                                ' picked point 1400 along kut0.
                                Dim new_line_1 As Line = New Line(ishodiste, naslov_gore_desno)
                                ' SetDatabaseDefaults copies the drawing's current entity defaults
                                ' onto the new line. It has to come before Layer and ColorIndex
                                ' are set, because it would otherwise overwrite them with the
                                ' current layer and colour.
                                new_line_1.SetDatabaseDefaults(db)
                                new_line_1.Visible = True
                                ' Every entity of the table goes on layer ISScad_PRORACUN. This
                                ' routine never creates that layer, so the drawing has to contain
                                ' it before the command runs.
                                new_line_1.Layer = "ISScad_PRORACUN"
                                ' ColorIndex 7 is the AutoCAD colour that shows black on a light
                                ' background and white on a dark one. The whole grid uses it,
                                ' while the title and some summary values get their own colours.
                                new_line_1.ColorIndex = 7
                                ' AppendEntity puts the line into model space, and
                                ' AddNewlyCreatedDBObject on the next line registers it with
                                ' acTrans. Both calls are needed for every new entity. If the
                                ' transaction later ends without Commit, the line is removed again
                                ' together with everything else.
                                acBlkTblRec.AppendEntity(new_line_1)
                                acTrans.AddNewlyCreatedDBObject(new_line_1, True)
                                ' new_line_2 is the left edge of the title band. It is 50 long and
                                ' runs from the picked point to red_gore_lijevo.
                                Dim new_line_2 As Line = New Line(ishodiste, red_gore_lijevo)
                                new_line_2.SetDatabaseDefaults(db)
                                new_line_2.Visible = True
                                new_line_2.Layer = "ISScad_PRORACUN"
                                new_line_2.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_2)
                                acTrans.AddNewlyCreatedDBObject(new_line_2, True)
                                ' new_line_4 is the right edge of the title band. It is drawn from
                                ' bottom to top, which makes no visible difference.
                                Dim new_line_4 As Line = New Line(naslov_dolje_desno, naslov_gore_desno)
                                new_line_4.SetDatabaseDefaults(db)
                                new_line_4.Visible = True
                                new_line_4.Layer = "ISScad_PRORACUN"
                                new_line_4.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_4)
                                acTrans.AddNewlyCreatedDBObject(new_line_4, True)
                                ' new_line_5 closes the band at the bottom. It is also the top
                                ' edge of row 0, which is why the row loop never draws top edges.
                                Dim new_line_5 As Line = New Line(red_gore_lijevo, naslov_dolje_desno)
                                new_line_5.SetDatabaseDefaults(db)
                                new_line_5.Visible = True
                                new_line_5.Layer = "ISScad_PRORACUN"
                                new_line_5.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_5)
                                acTrans.AddNewlyCreatedDBObject(new_line_5, True)

                                ' The title shows the position name from bsc_dana16 and the q from
                                ' bsc70, both as stored text after the separator rewrite.
                                Dim bsc_tlo_naslov As String = "POZICIJA " + bsc_dana16 + " - PRORACUN ODVODNJE PREMA DIN 1986 - q = " + bsc70 + " l/s"
                                ' The title is left-aligned 10 in and 25 down from the picked
                                ' point, which is the vertical middle of the 50-high title band.
                                Dim bsc_tlo_ins As New Point3d(ishodiste.X + 10, ishodiste.Y - 25, 0)
                                ' DBText is single-line text. With TextLeft and TextVerticalMid
                                ' set, the justification is not the default left-baseline, so
                                ' AutoCAD places the text by AlignmentPoint rather than by
                                ' Position.
                                Dim bsc_tlo_txt As New DBText
                                bsc_tlo_txt.SetDatabaseDefaults(db)
                                bsc_tlo_txt.HorizontalMode = TextHorizontalMode.TextLeft
                                bsc_tlo_txt.VerticalMode = TextVerticalMode.TextVerticalMid
                                bsc_tlo_txt.AlignmentPoint = bsc_tlo_ins
                                bsc_tlo_txt.Rotation = 0
                                ' The title is 18 high with a 0.8 width factor, the same as the
                                ' cell text. Only the column headings are larger, at 25.
                                bsc_tlo_txt.Height = 18
                                bsc_tlo_txt.WidthFactor = 0.8
                                bsc_tlo_txt.TextString = bsc_tlo_naslov
                                bsc_tlo_txt.Layer = "ISScad_PRORACUN"
                                ' ColorIndex 3 is green in the AutoCAD colour index, which sets
                                ' the title apart from the grid.
                                bsc_tlo_txt.ColorIndex = 3
                                acBlkTblRec.AppendEntity(bsc_tlo_txt)
                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt, True)
                                ' The column headings are drawn only when at least one fixture is
                                ' present. The box of row 0 that holds them is drawn by the loop
                                ' below in every case.
                                If tlo_zbir <> 0 Then
                                    ' Column headings are centred at 250, 650, 950 and 1250 from
                                    ' the left edge, the middles of the columns 0-500, 500-800,
                                    ' 800-1100 and 1100-1400 drawn in the loop below. They sit 100
                                    ' down, the middle of row 0, which spans 50 to 150 below the
                                    ' picked point.
                                    Dim bsc_tlo6 As New Point3d(ishodiste.X + 250, ishodiste.Y - 100, 0)
                                    ' All four headings share height 25, width factor 0.8, centre
                                    ' alignment and colour 7. Only their text and their point
                                    ' differ.
                                    Dim bsc_tlo_txt6 As New DBText
                                    bsc_tlo_txt6.SetDatabaseDefaults(db)
                                    bsc_tlo_txt6.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt6.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt6.AlignmentPoint = bsc_tlo6
                                    bsc_tlo_txt6.Rotation = 0
                                    ' A 25-high heading centred in a 100-high row leaves 37.5 of
                                    ' space above it and 37.5 below it.
                                    bsc_tlo_txt6.Height = 25
                                    bsc_tlo_txt6.WidthFactor = 0.8
                                    bsc_tlo_txt6.TextString = "NAZIV IZLJEVNOG MJESTA"
                                    bsc_tlo_txt6.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt6.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt6)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt6, True)

                                    ' Each heading point is derived from the one before it: 400,
                                    ' then 300, then 300 along kut0. Changing one offset therefore
                                    ' moves every heading to its right as well. The cell values of
                                    ' the fixture rows use the same chain.
                                    Dim bsc_tlo61 As Point3d = PolarPoint(bsc_tlo6, kut0, 400)
                                    Dim bsc_tlo_txt61 As New DBText
                                    bsc_tlo_txt61.SetDatabaseDefaults(db)
                                    bsc_tlo_txt61.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt61.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt61.AlignmentPoint = bsc_tlo61
                                    bsc_tlo_txt61.Rotation = 0
                                    bsc_tlo_txt61.Height = 25
                                    bsc_tlo_txt61.WidthFactor = 0.8
                                    bsc_tlo_txt61.TextString = "BROJ IZ. MJESTA"
                                    bsc_tlo_txt61.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt61.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt61)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt61, True)

                                    Dim bsc_tlo62 As Point3d = PolarPoint(bsc_tlo61, kut0, 300)
                                    Dim bsc_tlo_txt62 As New DBText
                                    bsc_tlo_txt62.SetDatabaseDefaults(db)
                                    bsc_tlo_txt62.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt62.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt62.AlignmentPoint = bsc_tlo62
                                    bsc_tlo_txt62.Rotation = 0
                                    bsc_tlo_txt62.Height = 25
                                    bsc_tlo_txt62.WidthFactor = 0.8
                                    ' "AWs" heads the unit value column. In the HRN EN table the
                                    ' same column is headed "DU".
                                    bsc_tlo_txt62.TextString = "AWs"
                                    bsc_tlo_txt62.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt62.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt62)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt62, True)

                                    Dim bsc_tlo63 As Point3d = PolarPoint(bsc_tlo62, kut0, 300)
                                    Dim bsc_tlo_txt63 As New DBText
                                    bsc_tlo_txt63.SetDatabaseDefaults(db)
                                    bsc_tlo_txt63.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt63.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt63.AlignmentPoint = bsc_tlo63
                                    bsc_tlo_txt63.Rotation = 0
                                    bsc_tlo_txt63.Height = 25
                                    bsc_tlo_txt63.WidthFactor = 0.8
                                    bsc_tlo_txt63.TextString = "SUMA AWs"
                                    bsc_tlo_txt63.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt63.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt63)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt63, True)
                                End If
                                ' bsc_tlo_sc4 numbers the drawn rows below the heading row and
                                ' sets their Y. bsc_tlo_sc5 collects the sum of count times unit
                                ' value for the total-units row. sc5 is kept as a string and
                                ' converted back to Double on each addition, so it is printed in
                                ' current-culture format.
                                Dim bsc_tlo_sc4 As Integer = 0 ' kod naredbe For
                                ' bsc_tlo_sc5 starts as "0" so that the first CDbl on it yields 0.
                                Dim bsc_tlo_sc5 As String = "0"
                                ' DIN row plan: i = 0 is the heading row, 1 to 14 are the fixture
                                ' rows in a fixed order, and 15 to 21 are the summary rows for
                                ' total units, sanitary flow, rain intensity, drained area, rain
                                ' flow, total flow and pipe size. The fixture order must match the
                                ' slot order of bsc_dana0 to bsc_dana13 and bsc56 to bsc69.
                                For i = 0 To 21
                                    ' out_Fz keeps "0" unless a case below sets it, and "0" means
                                    ' the row is not drawn.
                                    Dim out_Fz As String = "0"
                                    ' Because each Dim here has an initializer, the four strings
                                    ' are set back to "0" on every pass. A VB local declared in a
                                    ' loop body without an initializer would keep its value from
                                    ' the previous pass.
                                    Dim out_sirina As String = "0"
                                    Dim out_kolicina_h As String = "0"
                                    Dim out_kolicina_v As String = "0"

                                    ' Setting out_Fz to "1" makes the heading row pass the draw
                                    ' test whatever the data.
                                    If i = 0 Then
                                        out_Fz = "1"
                                    End If
                                    ' Summary rows are always drawn too, including when their
                                    ' values are "0".
                                    If i > 14 Then
                                        out_Fz = "1"
                                    End If
                                    ' In a fixture row, the count comes from the tag, the unit
                                    ' value is per fixture, and the product is shown in the last
                                    ' column. Example: 3 fixtures at 2.5 each give 7.5.
                                    If i = 1 Then
                                        ' out_Fz serves twice, as the printed count and as the
                                        ' draw flag. A count of 2 gives "2", which passes the draw
                                        ' test and is also the text shown in the count column. A
                                        ' negative count passes the test too, so its row is drawn
                                        ' and its negative product goes into the total.
                                        out_Fz = bsc_dana0f.ToString
                                        out_sirina = "WC SKOLJKA"
                                        out_kolicina_h = bsc56f.ToString
                                        ' CStr formats the product with the current culture, so 3
                                        ' times 2.5 prints as "7,5" under a comma culture. The
                                        ' running total later reads this text back with CDbl under
                                        ' the same culture, so the round trip keeps the value to
                                        ' the digits printed.
                                        out_kolicina_v = CStr(bsc_dana0f * bsc56f)
                                    End If
                                    If i = 2 Then
                                        out_Fz = bsc_dana1f.ToString
                                        out_sirina = "PISOAR"
                                        out_kolicina_h = bsc57f.ToString
                                        out_kolicina_v = CStr(bsc_dana1f * bsc57f)
                                    End If
                                    If i = 3 Then
                                        out_Fz = bsc_dana2f.ToString
                                        out_sirina = "BIDE"
                                        out_kolicina_h = bsc58f.ToString
                                        out_kolicina_v = CStr(bsc_dana2f * bsc58f)
                                    End If
                                    If i = 4 Then
                                        out_Fz = bsc_dana3f.ToString
                                        out_sirina = "TUS KADA"
                                        out_kolicina_h = bsc59f.ToString
                                        out_kolicina_v = CStr(bsc_dana3f * bsc59f)
                                    End If
                                    If i = 5 Then
                                        out_Fz = bsc_dana4f.ToString
                                        out_sirina = "LEZECA KADA"
                                        out_kolicina_h = bsc60f.ToString
                                        out_kolicina_v = CStr(bsc_dana4f * bsc60f)
                                    End If
                                    If i = 6 Then
                                        out_Fz = bsc_dana5f.ToString
                                        out_sirina = "JAKUZZI"
                                        out_kolicina_h = bsc61f.ToString
                                        out_kolicina_v = CStr(bsc_dana5f * bsc61f)
                                    End If
                                    If i = 7 Then
                                        out_Fz = bsc_dana6f.ToString
                                        out_sirina = "UMIVAONIK"
                                        out_kolicina_h = bsc62f.ToString
                                        out_kolicina_v = CStr(bsc_dana6f * bsc62f)
                                    End If
                                    If i = 8 Then
                                        out_Fz = bsc_dana7f.ToString
                                        out_sirina = "RESETKA"
                                        out_kolicina_h = bsc63f.ToString
                                        out_kolicina_v = CStr(bsc_dana7f * bsc63f)
                                    End If
                                    If i = 9 Then
                                        out_Fz = bsc_dana8f.ToString
                                        out_sirina = "PERILICA RUBLJA"
                                        out_kolicina_h = bsc64f.ToString
                                        out_kolicina_v = CStr(bsc_dana8f * bsc64f)
                                    End If
                                    If i = 10 Then
                                        out_Fz = bsc_dana9f.ToString
                                        out_sirina = "PERILICA SUDA"
                                        out_kolicina_h = bsc65f.ToString
                                        out_kolicina_v = CStr(bsc_dana9f * bsc65f)
                                    End If
                                    If i = 11 Then
                                        out_Fz = bsc_dana10f.ToString
                                        out_sirina = "SUDOPER"
                                        out_kolicina_h = bsc66f.ToString
                                        out_kolicina_v = CStr(bsc_dana10f * bsc66f)
                                    End If
                                    If i = 12 Then
                                        out_Fz = bsc_dana11f.ToString
                                        out_sirina = "TROCCADERO"
                                        out_kolicina_h = bsc67f.ToString
                                        out_kolicina_v = CStr(bsc_dana11f * bsc67f)
                                    End If
                                    If i = 13 Then
                                        out_Fz = bsc_dana12f.ToString
                                        out_sirina = "KANALICA"
                                        out_kolicina_h = bsc68f.ToString
                                        out_kolicina_v = CStr(bsc_dana12f * bsc68f)
                                    End If
                                    If i = 14 Then
                                        ' Row 14 is the last fixture row and pairs bsc_dana13 with
                                        ' bsc69. Because the summary rows start at i = 15, any
                                        ' further fixture row would also shift every summary
                                        ' index.
                                        out_Fz = bsc_dana13f.ToString
                                        out_sirina = "KONDENZAT"
                                        out_kolicina_h = bsc69f.ToString
                                        out_kolicina_v = CStr(bsc_dana13f * bsc69f)
                                    End If
                                    ' Rows whose count is 0 are skipped entirely: no grid lines,
                                    ' no text, and the row cursor does not move, so the next drawn
                                    ' row takes their place and the table has no gaps. out_Fz is a
                                    ' String compared with the number 0, so it is converted to a
                                    ' number at run time with the current culture.
                                    If out_Fz <> 0 Then
                                        ' These are the grid points for the current row, measured
                                        ' from its top-left corner red_gore_lijevo: dividers at 500,
                                        ' 800, 1100 and 1400 to the right, and the row bottom 100
                                        ' below. Example: for a table picked at (0,0), row 0 spans
                                        ' Y -50 to -150 with dividers at X 500, 800, 1100 and
                                        ' 1400.
                                        Dim bsc_tlo71 As Point3d = PolarPoint(red_gore_lijevo, kut0, 500)
                                        Dim bsc_tlo72 As Point3d = PolarPoint(bsc_tlo71, kut0, 300)
                                        Dim bsc_tlo73 As Point3d = PolarPoint(bsc_tlo72, kut0, 300)
                                        Dim bsc_tlo74 As Point3d = PolarPoint(bsc_tlo73, kut0, 300)
                                        ' bsc_tlo81 to bsc_tlo85 are the row's left edge point and
                                        ' divider points, each moved 100 along kut270. Together
                                        ' they are the five bottom corners of the row's cells.
                                        Dim bsc_tlo81 As Point3d = PolarPoint(red_gore_lijevo, kut270, 100)
                                        Dim bsc_tlo82 As Point3d = PolarPoint(bsc_tlo71, kut270, 100)
                                        Dim bsc_tlo83 As Point3d = PolarPoint(bsc_tlo72, kut270, 100)
                                        Dim bsc_tlo84 As Point3d = PolarPoint(bsc_tlo73, kut270, 100)
                                        Dim bsc_tlo85 As Point3d = PolarPoint(bsc_tlo74, kut270, 100)

                                        ' Each row draws its bottom edge across the full width,
                                        ' its left edge, its dividers and its right edge. Its top
                                        ' edge is the bottom of the row above, or of the title
                                        ' band for row 0, so no edge is drawn twice.
                                        Dim new_lineeee_1 As Line = New Line(bsc_tlo81, bsc_tlo85)
                                        new_lineeee_1.SetDatabaseDefaults(db)
                                        new_lineeee_1.Visible = True
                                        new_lineeee_1.Layer = "ISScad_PRORACUN"
                                        new_lineeee_1.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_1)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_1, True)
                                        ' new_lineeee_2 is the row's left edge, from
                                        ' red_gore_lijevo down to bsc_tlo81.
                                        Dim new_lineeee_2 As Line = New Line(red_gore_lijevo, bsc_tlo81)
                                        new_lineeee_2.SetDatabaseDefaults(db)
                                        new_lineeee_2.Visible = True
                                        new_lineeee_2.Layer = "ISScad_PRORACUN"
                                        new_lineeee_2.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_2)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_2, True)
                                        ' Summary rows (i of 15 and up) leave out the dividers at
                                        ' 500 and 800, so their labels can run across the first
                                        ' three columns. The dividers at 1100 and 1400 are always
                                        ' drawn and frame the value column.
                                        If i < 15 Then
                                            ' This divider, at 500, separates the name column from
                                            ' the count column.
                                            Dim new_lineeee_1dod As Line = New Line(bsc_tlo71, bsc_tlo82)
                                            new_lineeee_1dod.SetDatabaseDefaults(db)
                                            new_lineeee_1dod.Visible = True
                                            new_lineeee_1dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_1dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_1dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_1dod, True)
                                            ' This divider, at 800, separates the count from the
                                            ' unit value.
                                            Dim new_lineeee_2dod As Line = New Line(bsc_tlo72, bsc_tlo83)
                                            new_lineeee_2dod.SetDatabaseDefaults(db)
                                            new_lineeee_2dod.Visible = True
                                            new_lineeee_2dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_2dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_2dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_2dod, True)
                                        End If
                                        ' The divider at 1100 separates the unit value from the
                                        ' product in fixture rows. In summary rows it is the left
                                        ' edge of the value cell.
                                        Dim new_lineeee_3 As Line = New Line(bsc_tlo73, bsc_tlo84)
                                        new_lineeee_3.SetDatabaseDefaults(db)
                                        new_lineeee_3.Visible = True
                                        new_lineeee_3.Layer = "ISScad_PRORACUN"
                                        new_lineeee_3.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_3)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_3, True)
                                        ' The right edge at 1400 closes every row, fixture and
                                        ' summary alike.
                                        Dim new_lineeee_4 As Line = New Line(bsc_tlo74, bsc_tlo85)
                                        new_lineeee_4.SetDatabaseDefaults(db)
                                        new_lineeee_4.Visible = True
                                        new_lineeee_4.Layer = "ISScad_PRORACUN"
                                        new_lineeee_4.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_4)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_4, True)

                                        ' The heading row (i = 0) gets no row number. Its column
                                        ' headings, when drawn, use the fixed Y of 100 below the
                                        ' picked point, the middle of grid row 0.
                                        If i > 0 Then
                                            ' Example: a first drawn row of 2 × 6 = 12 and a
                                            ' second of 3 × 0.5 = 1.5 take bsc_tlo_sc5 from "0" to
                                            ' "12" and then to "13.5", or to "13,5" under a comma
                                            ' culture. The Double sum is turned back into text
                                            ' implicitly when it is assigned.
                                            If i < 15 Then
                                                ' Only fixture rows add to the total. Rows skipped
                                                ' for a zero count never get here, and they would
                                                ' add 0 anyway.
                                                bsc_tlo_sc5 = CDbl(bsc_tlo_sc5) + CDbl(out_kolicina_v)
                                            End If
                                            ' bsc_tlo_sc4 goes up only for rows that are actually
                                            ' drawn, so the text stays in step with the grid even
                                            ' when fixtures are missing. Example: if only WC and
                                            ' basin have counts, the WC row is text row 1 and the
                                            ' basin row is text row 2.
                                            bsc_tlo_sc4 = bsc_tlo_sc4 + 1

                                            ' Text row k is centred 100 + 100 k below the picked
                                            ' point. The grid starts 50 below the point and each
                                            ' row is 100 high, so row k spans 50 + 100 k to 150 +
                                            ' 100 k below it, and this is its vertical middle.
                                            ' Example: row 1 text sits 200 down, inside a row
                                            ' spanning 150 to 250 down.
                                            Dim bsc_tlo_red As New Point3d(ishodiste.X + 250, ishodiste.Y - 100 - 100 * bsc_tlo_sc4, 0)
                                            ' The four fixture values use the same centred column
                                            ' positions as the headings: 250, 650, 950 and 1250
                                            ' from the left edge.
                                            If i < 15 Then
                                                Dim bsc_tlo_txt81 As New DBText
                                                bsc_tlo_txt81.SetDatabaseDefaults(db)
                                                bsc_tlo_txt81.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt81.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt81.AlignmentPoint = bsc_tlo_red
                                                bsc_tlo_txt81.Rotation = 0
                                                bsc_tlo_txt81.Height = 18
                                                bsc_tlo_txt81.WidthFactor = 0.8
                                                ' The name column shows out_sirina, the fixed label
                                                ' that the case above set for this i.
                                                bsc_tlo_txt81.TextString = out_sirina
                                                bsc_tlo_txt81.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt81.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt81)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt81, True)

                                                ' The count sits 400 right of the name centre, at
                                                ' 650 from the edge. The unit value and the product
                                                ' follow 300 apart, at 950 and 1250.
                                                Dim bsc_tlo811 As Point3d = PolarPoint(bsc_tlo_red, kut0, 400)
                                                Dim bsc_tlo_txt811 As New DBText
                                                bsc_tlo_txt811.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt811.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811.AlignmentPoint = bsc_tlo811
                                                bsc_tlo_txt811.Rotation = 0
                                                bsc_tlo_txt811.Height = 18
                                                bsc_tlo_txt811.WidthFactor = 0.8
                                                bsc_tlo_txt811.TextString = out_Fz
                                                bsc_tlo_txt811.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt811.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811, True)

                                                Dim bsc_tlo812 As Point3d = PolarPoint(bsc_tlo811, kut0, 300)
                                                Dim bsc_tlo_txt812 As New DBText
                                                bsc_tlo_txt812.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812.AlignmentPoint = bsc_tlo812
                                                bsc_tlo_txt812.Rotation = 0
                                                bsc_tlo_txt812.Height = 18
                                                bsc_tlo_txt812.WidthFactor = 0.8
                                                ' The unit value printed here is the converted value
                                                ' turned back into text. A stored "6.0" therefore
                                                ' shows as "6".
                                                bsc_tlo_txt812.TextString = out_kolicina_h
                                                bsc_tlo_txt812.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812, True)

                                                Dim bsc_tlo813 As Point3d = PolarPoint(bsc_tlo812, kut0, 300)
                                                Dim bsc_tlo_txt813 As New DBText
                                                bsc_tlo_txt813.SetDatabaseDefaults(db)
                                                bsc_tlo_txt813.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt813.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt813.AlignmentPoint = bsc_tlo813
                                                bsc_tlo_txt813.Rotation = 0
                                                bsc_tlo_txt813.Height = 18
                                                bsc_tlo_txt813.WidthFactor = 0.8
                                                ' The product text is the same string that was added
                                                ' to the running total above.
                                                bsc_tlo_txt813.TextString = out_kolicina_v
                                                bsc_tlo_txt813.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt813.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt813)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt813, True)
                                            End If
                                            ' Summary labels are left-aligned 240 left of the
                                            ' first column centre, which is 10 in from the table
                                            ' edge, the same indent as the title. Their values are
                                            ' centred 1000 right of the first column centre, 1250
                                            ' from the edge, which is the middle of the last
                                            ' column between 1100 and 1400.
                                            Dim bsc_tlo811c As New Point3d(bsc_tlo_red.X - 240, bsc_tlo_red.Y, 0)
                                            ' The total-units row prints the sum collected from
                                            ' the fixture rows. Because i counts upward, every
                                            ' fixture row has been processed before i reaches 15.
                                            If i = 15 Then
                                                Dim bsc_tlo_txt811p5 As New DBText
                                                bsc_tlo_txt811p5.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811p5.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt811p5.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811p5.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt811p5.Rotation = 0
                                                bsc_tlo_txt811p5.Height = 18
                                                bsc_tlo_txt811p5.WidthFactor = 0.8
                                                bsc_tlo_txt811p5.TextString = "AWs UKUPNO"
                                                bsc_tlo_txt811p5.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt811p5.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811p5)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811p5, True)

                                                Dim bsc_tlo811p51 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt811p51 As New DBText
                                                bsc_tlo_txt811p51.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811p51.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt811p51.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811p51.AlignmentPoint = bsc_tlo811p51
                                                bsc_tlo_txt811p51.Rotation = 0
                                                bsc_tlo_txt811p51.Height = 18
                                                bsc_tlo_txt811p51.WidthFactor = 0.8
                                                ' The total is printed as it stands, with no
                                                ' rounding, in the current culture's number format.
                                                bsc_tlo_txt811p51.TextString = bsc_tlo_sc5
                                                bsc_tlo_txt811p51.Layer = "ISScad_PRORACUN"
                                                ' Summary values are coloured by row: 4 (cyan) for
                                                ' the unit total, 30 for the sanitary flow, 5 (blue)
                                                ' for the rain flow, 1 (red) for the total flow and
                                                ' 2 (yellow) for the pipe size. The intensity and
                                                ' area values stay at 7.
                                                bsc_tlo_txt811p51.ColorIndex = 4
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811p51)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811p51, True)
                                            End If
                                            ' Sanitary flow is printed from bsc_dana20 as stored;
                                            ' it is not computed here.
                                            If i = 16 Then
                                                Dim bsc_tlo_txt812p5 As New DBText
                                                bsc_tlo_txt812p5.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p5.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p5.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p5.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p5.Rotation = 0
                                                bsc_tlo_txt812p5.Height = 18
                                                bsc_tlo_txt812p5.WidthFactor = 0.8
                                                bsc_tlo_txt812p5.TextString = "PROTOK SANITARNE ODVODNJE"
                                                bsc_tlo_txt812p5.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p5.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p5)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p5, True)

                                                Dim bsc_tlo812p51 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p51 As New DBText
                                                bsc_tlo_txt812p51.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p51.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p51.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p51.AlignmentPoint = bsc_tlo812p51
                                                bsc_tlo_txt812p51.Rotation = 0
                                                bsc_tlo_txt812p51.Height = 18
                                                bsc_tlo_txt812p51.WidthFactor = 0.8
                                                ' The stored text is printed after the separator
                                                ' rewrite. A stored "2.3" therefore shows as "2,3"
                                                ' under a comma culture, matching the computed rows.
                                                bsc_tlo_txt812p51.TextString = bsc_dana20 & " l/s"
                                                bsc_tlo_txt812p51.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p51.ColorIndex = 30
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p51)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p51, True)
                                            End If
                                            If i = 17 Then
                                                ' Rain intensity per hectare is the rain flow
                                                ' divided by the drained area. The rain flow is
                                                ' total flow bsc_dana18 minus sanitary flow
                                                ' bsc_dana20, rounded to 3 places, and the area
                                                ' bsc_dana24 is in ha; the quotient is rounded to 3
                                                ' places again. Example: 5.5 - 2.3 = 3.2 l/s over
                                                ' 0.02 ha gives 160 l/s/ha. Dividing a Double by
                                                ' zero raises no exception in .NET, it yields
                                                ' Infinity or NaN, so the division can run before
                                                ' the area is tested. Math.Round rounds half to even
                                                ' by default.
                                                Dim intenzitet_oborina As Double = Math.Round(CDbl(bsc_dana18) - CDbl(bsc_dana20), 3) / CDbl(bsc_dana24)
                                                intenzitet_oborina = Math.Round(intenzitet_oborina, 3)
                                                ' An area of 0 shows an intensity of 0 instead of
                                                ' Infinity or NaN. This includes the default "0"
                                                ' that bsc_dana24 keeps when the record has fewer
                                                ' than 25 entries.
                                                If CDbl(bsc_dana24) = 0 Then
                                                    intenzitet_oborina = 0
                                                End If
                                                Dim bsc_tlo_txt812p52 As New DBText
                                                bsc_tlo_txt812p52.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p52.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p52.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p52.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p52.Rotation = 0
                                                bsc_tlo_txt812p52.Height = 18
                                                bsc_tlo_txt812p52.WidthFactor = 0.8
                                                bsc_tlo_txt812p52.TextString = "INTENZITET OBORINA"
                                                bsc_tlo_txt812p52.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p52.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p52)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p52, True)

                                                Dim bsc_tlo812p52 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p52b As New DBText
                                                bsc_tlo_txt812p52b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p52b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p52b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p52b.AlignmentPoint = bsc_tlo812p52
                                                bsc_tlo_txt812p52b.Rotation = 0
                                                bsc_tlo_txt812p52b.Height = 18
                                                bsc_tlo_txt812p52b.WidthFactor = 0.8
                                                ' Joining a Double to a string with & formats it
                                                ' with the current culture. 160 prints as "160", and
                                                ' 12.5 prints as "12,5" under a comma culture.
                                                bsc_tlo_txt812p52b.TextString = intenzitet_oborina & " l/s/ha"
                                                bsc_tlo_txt812p52b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p52b.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p52b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p52b, True)
                                            End If
                                            ' The area row prints bsc_dana24 as stored text, the
                                            ' same value the intensity row divided by.
                                            If i = 18 Then
                                                Dim bsc_tlo_txt812p53 As New DBText
                                                bsc_tlo_txt812p53.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p53.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p53.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p53.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p53.Rotation = 0
                                                bsc_tlo_txt812p53.Height = 18
                                                bsc_tlo_txt812p53.WidthFactor = 0.8
                                                bsc_tlo_txt812p53.TextString = "POVRŠINA ODVODNJE"
                                                bsc_tlo_txt812p53.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p53.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p53)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p53, True)

                                                Dim bsc_tlo812p53 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p53b As New DBText
                                                bsc_tlo_txt812p53b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p53b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p53b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p53b.AlignmentPoint = bsc_tlo812p53
                                                bsc_tlo_txt812p53b.Rotation = 0
                                                bsc_tlo_txt812p53b.Height = 18
                                                bsc_tlo_txt812p53b.WidthFactor = 0.8
                                                ' The area is printed as stored text, so a stored
                                                ' "0.020" keeps its trailing zero, while the
                                                ' intensity row above shows a computed number.
                                                bsc_tlo_txt812p53b.TextString = bsc_dana24 & " ha"
                                                bsc_tlo_txt812p53b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p53b.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p53b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p53b, True)
                                            End If
                                            If i = 19 Then
                                                ' Rain flow is not stored on the tag. It is derived
                                                ' as total flow minus sanitary flow, rounded to 3
                                                ' decimals, which is the same figure the intensity
                                                ' row divides by. Example: 5.5 - 2.3 gives 3.2 l/s.
                                                Dim protok_oborinski As Double = CDbl(bsc_dana18) - CDbl(bsc_dana20)
                                                protok_oborinski = Math.Round(protok_oborinski, 3)
                                                Dim bsc_tlo_txt812p54 As New DBText
                                                bsc_tlo_txt812p54.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p54.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p54.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p54.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p54.Rotation = 0
                                                bsc_tlo_txt812p54.Height = 18
                                                bsc_tlo_txt812p54.WidthFactor = 0.8
                                                ' The DIN label names the intensity i, while the HRN
                                                ' EN and SAMING labels print r in the same place.
                                                ' Only the label differs; the value is computed the
                                                ' same way.
                                                bsc_tlo_txt812p54.TextString = "PROTOK OBORINSKE ODVODNJE (Q = i * A * C)"
                                                bsc_tlo_txt812p54.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p54.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p54)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p54, True)

                                                Dim bsc_tlo812p54 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p54b As New DBText
                                                bsc_tlo_txt812p54b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p54b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p54b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p54b.AlignmentPoint = bsc_tlo812p54
                                                bsc_tlo_txt812p54b.Rotation = 0
                                                bsc_tlo_txt812p54b.Height = 18
                                                bsc_tlo_txt812p54b.WidthFactor = 0.8
                                                ' ToString on the rounded Double drops trailing
                                                ' zeros, so a rain flow of 3.20 prints as "3.2".
                                                bsc_tlo_txt812p54b.TextString = protok_oborinski.ToString & " l/s"
                                                bsc_tlo_txt812p54b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p54b.ColorIndex = 5
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p54b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p54b, True)
                                            End If
                                            ' The total flow comes after the rain flow, so the
                                            ' summary reads sanitary flow, intensity, area, rain
                                            ' flow and then total flow.
                                            If i = 20 Then
                                                Dim bsc_tlo_txt812p55 As New DBText
                                                bsc_tlo_txt812p55.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p55.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p55.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p55.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p55.Rotation = 0
                                                bsc_tlo_txt812p55.Height = 18
                                                bsc_tlo_txt812p55.WidthFactor = 0.8
                                                bsc_tlo_txt812p55.TextString = "UKUPAN PROTOK"
                                                bsc_tlo_txt812p55.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p55.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p55)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p55, True)

                                                Dim bsc_tlo812p55 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p55b As New DBText
                                                bsc_tlo_txt812p55b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p55b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p55b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p55b.AlignmentPoint = bsc_tlo812p55
                                                bsc_tlo_txt812p55b.Rotation = 0
                                                bsc_tlo_txt812p55b.Height = 18
                                                bsc_tlo_txt812p55b.WidthFactor = 0.8
                                                ' Total flow is printed as stored. The rain flow row
                                                ' is derived from it, so total equals sanitary plus
                                                ' rain in the table, up to rounding to 3 decimals.
                                                bsc_tlo_txt812p55b.TextString = bsc_dana18 & " l/s"
                                                bsc_tlo_txt812p55b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p55b.ColorIndex = 1
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p55b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p55b, True)
                                            End If
                                            ' The pipe size row is the last drawn row of the DIN
                                            ' table. After it the loop ends, the H and S tests
                                            ' fail, and the routine goes on to Commit.
                                            If i = 21 Then
                                                Dim bsc_tlo_txt812p56 As New DBText
                                                bsc_tlo_txt812p56.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p56.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p56.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p56.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p56.Rotation = 0
                                                bsc_tlo_txt812p56.Height = 18
                                                bsc_tlo_txt812p56.WidthFactor = 0.8
                                                bsc_tlo_txt812p56.TextString = "ODABRANI PROFIL CIJEVI"
                                                bsc_tlo_txt812p56.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p56.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p56)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p56, True)

                                                Dim bsc_tlo812p56 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p56b As New DBText
                                                bsc_tlo_txt812p56b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p56b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p56b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p56b.AlignmentPoint = bsc_tlo812p56
                                                bsc_tlo_txt812p56b.Rotation = 0
                                                bsc_tlo_txt812p56b.Height = 18
                                                bsc_tlo_txt812p56b.WidthFactor = 0.8
                                                ' The pipe size is stored as text and printed with a
                                                ' DN prefix; it is not converted to a number.
                                                bsc_tlo_txt812p56b.TextString = "DN " & bsc_dana19
                                                bsc_tlo_txt812p56b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p56b.ColorIndex = 2
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p56b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p56b, True)
                                            End If
                                        End If
                                        ' Moving the row cursor to this row's bottom-left corner
                                        ' puts the next drawn row directly underneath. Every other
                                        ' grid point of the next row is recomputed from red_gore_lijevo
                                        ' at the start of its pass.
                                        red_gore_lijevo = bsc_tlo81
                                        bsc_tlo71 = bsc_tlo82
                                        bsc_tlo72 = bsc_tlo83
                                        bsc_tlo73 = bsc_tlo84
                                        bsc_tlo74 = bsc_tlo85
                                    End If
                                Next
                            End If

                            ' The HRN EN 12056 layout has the same geometry as the DIN branch:
                            ' 1400 wide, the same columns and the same row plan. Only the title,
                            ' the DU labels and the rain formula label differ. Because the three
                            ' branches keep separate copies of the row plan, a new fixture type or
                            ' summary row has to be added to each of them.
                            If bsc_dana17 = "H" Then ' HRN EN 12056
                                ' ppo, ppr and the other variables here are declared again because
                                ' each If block has its own scope. None of them share values with
                                ' the DIN branch.
                                Dim ppo As New PromptPointOptions("")
                                ppo.Message = vbLf & "Oznacite gornju lijevu tocku ubacaja izracuna: "
                                ppo.UseBasePoint = False
                                ' Like the DIN prompt, this one keeps only X and Y of the pick and
                                ' leaves on Cancel before anything is drawn.
                                Dim ppr As PromptPointResult = doc.Editor.GetPoint(ppo)
                                Dim odabrana_tocka As Point3d = ppr.Value
                                Dim ishodiste As Point3d = New Point3d(odabrana_tocka.X, odabrana_tocka.Y, 0)
                                If ppr.Status = PromptStatus.Cancel Then
                                    Exit Sub
                                End If
                                ' The title band geometry matches the DIN branch exactly. Changing
                                ' the table width means changing the 1400 here and in the DIN
                                ' branch, along with the dividers in both row loops.
                                Dim red_gore_lijevo As Point3d = PolarPoint(ishodiste, kut270, 50)
                                Dim naslov_gore_desno As Point3d = PolarPoint(ishodiste, kut0, 1400)
                                Dim naslov_dolje_desno As Point3d = PolarPoint(naslov_gore_desno, kut270, 50)
                                Dim new_line_1 As Line = New Line(ishodiste, naslov_gore_desno)
                                new_line_1.SetDatabaseDefaults(db)
                                new_line_1.Visible = True
                                new_line_1.Layer = "ISScad_PRORACUN"
                                new_line_1.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_1)
                                acTrans.AddNewlyCreatedDBObject(new_line_1, True)
                                Dim new_line_2 As Line = New Line(ishodiste, red_gore_lijevo)
                                new_line_2.SetDatabaseDefaults(db)
                                new_line_2.Visible = True
                                new_line_2.Layer = "ISScad_PRORACUN"
                                new_line_2.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_2)
                                acTrans.AddNewlyCreatedDBObject(new_line_2, True)
                                Dim new_line_4 As Line = New Line(naslov_dolje_desno, naslov_gore_desno)
                                new_line_4.SetDatabaseDefaults(db)
                                new_line_4.Visible = True
                                new_line_4.Layer = "ISScad_PRORACUN"
                                new_line_4.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_4)
                                acTrans.AddNewlyCreatedDBObject(new_line_4, True)
                                Dim new_line_5 As Line = New Line(red_gore_lijevo, naslov_dolje_desno)
                                new_line_5.SetDatabaseDefaults(db)
                                new_line_5.Visible = True
                                new_line_5.Layer = "ISScad_PRORACUN"
                                new_line_5.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_5)
                                acTrans.AddNewlyCreatedDBObject(new_line_5, True)

                                ' Like the DIN title, this one shows the position name and the q
                                ' from bsc70 as stored text.
                                Dim bsc_tlo_naslov As String = "POZICIJA " + bsc_dana16 + " - PRORACUN ODVODNJE PREMA HRN EN 12056 - q = " + bsc70 + " l/s"
                                ' The title sits at the same 10 right and 25 down as in the DIN
                                ' table.
                                Dim bsc_tlo_ins As New Point3d(ishodiste.X + 10, ishodiste.Y - 25, 0)
                                Dim bsc_tlo_txt As New DBText
                                bsc_tlo_txt.SetDatabaseDefaults(db)
                                bsc_tlo_txt.HorizontalMode = TextHorizontalMode.TextLeft
                                bsc_tlo_txt.VerticalMode = TextVerticalMode.TextVerticalMid
                                bsc_tlo_txt.AlignmentPoint = bsc_tlo_ins
                                bsc_tlo_txt.Rotation = 0
                                bsc_tlo_txt.Height = 18
                                bsc_tlo_txt.WidthFactor = 0.8
                                bsc_tlo_txt.TextString = bsc_tlo_naslov
                                bsc_tlo_txt.Layer = "ISScad_PRORACUN"
                                bsc_tlo_txt.ColorIndex = 3
                                acBlkTblRec.AppendEntity(bsc_tlo_txt)
                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt, True)

                                ' The headings are the same as in the DIN table apart from the
                                ' last two, "DU" and "SUMA DU".
                                If tlo_zbir <> 0 Then
                                    Dim bsc_tlo6 As New Point3d(ishodiste.X + 250, ishodiste.Y - 100, 0)
                                    Dim bsc_tlo_txt6 As New DBText
                                    bsc_tlo_txt6.SetDatabaseDefaults(db)
                                    bsc_tlo_txt6.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt6.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt6.AlignmentPoint = bsc_tlo6
                                    bsc_tlo_txt6.Rotation = 0
                                    bsc_tlo_txt6.Height = 25
                                    bsc_tlo_txt6.WidthFactor = 0.8
                                    bsc_tlo_txt6.TextString = "NAZIV IZLJEVNOG MJESTA"
                                    bsc_tlo_txt6.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt6.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt6)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt6, True)

                                    Dim bsc_tlo61 As Point3d = PolarPoint(bsc_tlo6, kut0, 400)
                                    Dim bsc_tlo_txt61 As New DBText
                                    bsc_tlo_txt61.SetDatabaseDefaults(db)
                                    bsc_tlo_txt61.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt61.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt61.AlignmentPoint = bsc_tlo61
                                    bsc_tlo_txt61.Rotation = 0
                                    bsc_tlo_txt61.Height = 25
                                    bsc_tlo_txt61.WidthFactor = 0.8
                                    bsc_tlo_txt61.TextString = "BROJ IZ. MJESTA"
                                    bsc_tlo_txt61.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt61.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt61)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt61, True)

                                    Dim bsc_tlo62 As Point3d = PolarPoint(bsc_tlo61, kut0, 300)
                                    Dim bsc_tlo_txt62 As New DBText
                                    bsc_tlo_txt62.SetDatabaseDefaults(db)
                                    bsc_tlo_txt62.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt62.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt62.AlignmentPoint = bsc_tlo62
                                    bsc_tlo_txt62.Rotation = 0
                                    bsc_tlo_txt62.Height = 25
                                    bsc_tlo_txt62.WidthFactor = 0.8
                                    ' Here the unit column is headed DU, but the unit values come
                                    ' from the same bsc56 to bsc69 slots as in the DIN branch.
                                    bsc_tlo_txt62.TextString = "DU"
                                    bsc_tlo_txt62.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt62.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt62)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt62, True)

                                    Dim bsc_tlo63 As Point3d = PolarPoint(bsc_tlo62, kut0, 300)
                                    Dim bsc_tlo_txt63 As New DBText
                                    bsc_tlo_txt63.SetDatabaseDefaults(db)
                                    bsc_tlo_txt63.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt63.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt63.AlignmentPoint = bsc_tlo63
                                    bsc_tlo_txt63.Rotation = 0
                                    bsc_tlo_txt63.Height = 25
                                    bsc_tlo_txt63.WidthFactor = 0.8
                                    ' "SUMA DU" heads the product column, which holds count times
                                    ' unit value exactly as in the DIN table.
                                    bsc_tlo_txt63.TextString = "SUMA DU"
                                    bsc_tlo_txt63.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt63.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt63)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt63, True)
                                End If

                                ' The row counter and the running total work as in the DIN branch.
                                Dim bsc_tlo_sc4 As Integer = 0 ' kod naredbe For
                                Dim bsc_tlo_sc5 As String = "0"
                                ' Worked example for this loop: a tag with counts only in the
                                ' first and seventh slots draws row 0, two fixture rows and seven
                                ' summary rows. That is ten rows in all, so the table ends 50 + 10
                                ' × 100 = 1050 below the picked point. With no fixtures it still
                                ' draws eight rows and ends 850 below.
                                For i = 0 To 21
                                    Dim out_Fz As String = "0"
                                    Dim out_sirina As String = "0"
                                    Dim out_kolicina_h As String = "0"
                                    Dim out_kolicina_v As String = "0"

                                    ' i = 0 is forced visible here too, so the heading row box is
                                    ' drawn even when tlo_zbir is 0 and the headings themselves
                                    ' are left out.
                                    If i = 0 Then
                                        out_Fz = "1"
                                    End If
                                    If i > 14 Then
                                        out_Fz = "1"
                                    End If
                                    ' The HRN EN fixture cases match the DIN ones in labels, in
                                    ' order and in the unit slots bsc56 to bsc69.
                                    If i = 1 Then
                                        out_Fz = bsc_dana0f.ToString
                                        out_sirina = "WC SKOLJKA"
                                        out_kolicina_h = bsc56f.ToString
                                        out_kolicina_v = CStr(bsc_dana0f * bsc56f)
                                    End If
                                    If i = 2 Then
                                        out_Fz = bsc_dana1f.ToString
                                        out_sirina = "PISOAR"
                                        out_kolicina_h = bsc57f.ToString
                                        out_kolicina_v = CStr(bsc_dana1f * bsc57f)
                                    End If
                                    If i = 3 Then
                                        out_Fz = bsc_dana2f.ToString
                                        out_sirina = "BIDE"
                                        out_kolicina_h = bsc58f.ToString
                                        out_kolicina_v = CStr(bsc_dana2f * bsc58f)
                                    End If
                                    If i = 4 Then
                                        out_Fz = bsc_dana3f.ToString
                                        out_sirina = "TUS KADA"
                                        out_kolicina_h = bsc59f.ToString
                                        out_kolicina_v = CStr(bsc_dana3f * bsc59f)
                                    End If
                                    If i = 5 Then
                                        out_Fz = bsc_dana4f.ToString
                                        out_sirina = "LEZECA KADA"
                                        out_kolicina_h = bsc60f.ToString
                                        out_kolicina_v = CStr(bsc_dana4f * bsc60f)
                                    End If
                                    If i = 6 Then
                                        out_Fz = bsc_dana5f.ToString
                                        out_sirina = "JAKUZZI"
                                        out_kolicina_h = bsc61f.ToString
                                        out_kolicina_v = CStr(bsc_dana5f * bsc61f)
                                    End If
                                    If i = 7 Then
                                        out_Fz = bsc_dana6f.ToString
                                        out_sirina = "UMIVAONIK"
                                        out_kolicina_h = bsc62f.ToString
                                        out_kolicina_v = CStr(bsc_dana6f * bsc62f)
                                    End If
                                    If i = 8 Then
                                        out_Fz = bsc_dana7f.ToString
                                        out_sirina = "RESETKA"
                                        out_kolicina_h = bsc63f.ToString
                                        out_kolicina_v = CStr(bsc_dana7f * bsc63f)
                                    End If
                                    If i = 9 Then
                                        out_Fz = bsc_dana8f.ToString
                                        out_sirina = "PERILICA RUBLJA"
                                        out_kolicina_h = bsc64f.ToString
                                        out_kolicina_v = CStr(bsc_dana8f * bsc64f)
                                    End If
                                    If i = 10 Then
                                        out_Fz = bsc_dana9f.ToString
                                        out_sirina = "PERILICA SUDA"
                                        out_kolicina_h = bsc65f.ToString
                                        out_kolicina_v = CStr(bsc_dana9f * bsc65f)
                                    End If
                                    If i = 11 Then
                                        out_Fz = bsc_dana10f.ToString
                                        out_sirina = "SUDOPER"
                                        out_kolicina_h = bsc66f.ToString
                                        out_kolicina_v = CStr(bsc_dana10f * bsc66f)
                                    End If
                                    If i = 12 Then
                                        out_Fz = bsc_dana11f.ToString
                                        out_sirina = "TROCCADERO"
                                        out_kolicina_h = bsc67f.ToString
                                        out_kolicina_v = CStr(bsc_dana11f * bsc67f)
                                    End If
                                    If i = 13 Then
                                        out_Fz = bsc_dana12f.ToString
                                        out_sirina = "KANALICA"
                                        out_kolicina_h = bsc68f.ToString
                                        out_kolicina_v = CStr(bsc_dana12f * bsc68f)
                                    End If
                                    If i = 14 Then
                                        out_Fz = bsc_dana13f.ToString
                                        out_sirina = "KONDENZAT"
                                        out_kolicina_h = bsc69f.ToString
                                        out_kolicina_v = CStr(bsc_dana13f * bsc69f)
                                    End If
                                    ' The zero-count skip works as in the DIN loop: the next drawn
                                    ' row moves up to fill the place.
                                    If out_Fz <> 0 Then
                                        Dim bsc_tlo71 As Point3d = PolarPoint(red_gore_lijevo, kut0, 500)
                                        Dim bsc_tlo72 As Point3d = PolarPoint(bsc_tlo71, kut0, 300)
                                        Dim bsc_tlo73 As Point3d = PolarPoint(bsc_tlo72, kut0, 300)
                                        Dim bsc_tlo74 As Point3d = PolarPoint(bsc_tlo73, kut0, 300)
                                        Dim bsc_tlo81 As Point3d = PolarPoint(red_gore_lijevo, kut270, 100)
                                        Dim bsc_tlo82 As Point3d = PolarPoint(bsc_tlo71, kut270, 100)
                                        Dim bsc_tlo83 As Point3d = PolarPoint(bsc_tlo72, kut270, 100)
                                        Dim bsc_tlo84 As Point3d = PolarPoint(bsc_tlo73, kut270, 100)
                                        Dim bsc_tlo85 As Point3d = PolarPoint(bsc_tlo74, kut270, 100)

                                        Dim new_lineeee_1 As Line = New Line(bsc_tlo81, bsc_tlo85)
                                        new_lineeee_1.SetDatabaseDefaults(db)
                                        new_lineeee_1.Visible = True
                                        new_lineeee_1.Layer = "ISScad_PRORACUN"
                                        new_lineeee_1.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_1)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_1, True)
                                        Dim new_lineeee_2 As Line = New Line(red_gore_lijevo, bsc_tlo81)
                                        new_lineeee_2.SetDatabaseDefaults(db)
                                        new_lineeee_2.Visible = True
                                        new_lineeee_2.Layer = "ISScad_PRORACUN"
                                        new_lineeee_2.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_2)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_2, True)
                                        If i < 15 Then
                                            Dim new_lineeee_1dod As Line = New Line(bsc_tlo71, bsc_tlo82)
                                            new_lineeee_1dod.SetDatabaseDefaults(db)
                                            new_lineeee_1dod.Visible = True
                                            new_lineeee_1dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_1dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_1dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_1dod, True)
                                            Dim new_lineeee_2dod As Line = New Line(bsc_tlo72, bsc_tlo83)
                                            new_lineeee_2dod.SetDatabaseDefaults(db)
                                            new_lineeee_2dod.Visible = True
                                            new_lineeee_2dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_2dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_2dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_2dod, True)
                                        End If
                                        Dim new_lineeee_3 As Line = New Line(bsc_tlo73, bsc_tlo84)
                                        new_lineeee_3.SetDatabaseDefaults(db)
                                        new_lineeee_3.Visible = True
                                        new_lineeee_3.Layer = "ISScad_PRORACUN"
                                        new_lineeee_3.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_3)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_3, True)
                                        Dim new_lineeee_4 As Line = New Line(bsc_tlo74, bsc_tlo85)
                                        new_lineeee_4.SetDatabaseDefaults(db)
                                        new_lineeee_4.Visible = True
                                        new_lineeee_4.Layer = "ISScad_PRORACUN"
                                        new_lineeee_4.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_4)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_4, True)

                                        If i > 0 Then
                                            If i < 15 Then
                                                ' The running total collects count times unit value
                                                ' for the "DU UKUPNO" row, in the same order in
                                                ' which the rows are drawn.
                                                bsc_tlo_sc5 = CDbl(bsc_tlo_sc5) + CDbl(out_kolicina_v)
                                            End If
                                            bsc_tlo_sc4 = bsc_tlo_sc4 + 1

                                            Dim bsc_tlo_red As New Point3d(ishodiste.X + 250, ishodiste.Y - 100 - 100 * bsc_tlo_sc4, 0)
                                            If i < 15 Then
                                                Dim bsc_tlo_txt81 As New DBText
                                                bsc_tlo_txt81.SetDatabaseDefaults(db)
                                                bsc_tlo_txt81.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt81.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt81.AlignmentPoint = bsc_tlo_red
                                                bsc_tlo_txt81.Rotation = 0
                                                bsc_tlo_txt81.Height = 18
                                                bsc_tlo_txt81.WidthFactor = 0.8
                                                bsc_tlo_txt81.TextString = out_sirina
                                                bsc_tlo_txt81.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt81.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt81)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt81, True)

                                                Dim bsc_tlo811 As Point3d = PolarPoint(bsc_tlo_red, kut0, 400)
                                                Dim bsc_tlo_txt811 As New DBText
                                                bsc_tlo_txt811.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt811.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811.AlignmentPoint = bsc_tlo811
                                                bsc_tlo_txt811.Rotation = 0
                                                bsc_tlo_txt811.Height = 18
                                                bsc_tlo_txt811.WidthFactor = 0.8
                                                bsc_tlo_txt811.TextString = out_Fz
                                                bsc_tlo_txt811.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt811.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811, True)

                                                Dim bsc_tlo812 As Point3d = PolarPoint(bsc_tlo811, kut0, 300)
                                                Dim bsc_tlo_txt812 As New DBText
                                                bsc_tlo_txt812.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812.AlignmentPoint = bsc_tlo812
                                                bsc_tlo_txt812.Rotation = 0
                                                bsc_tlo_txt812.Height = 18
                                                bsc_tlo_txt812.WidthFactor = 0.8
                                                bsc_tlo_txt812.TextString = out_kolicina_h
                                                bsc_tlo_txt812.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812, True)

                                                Dim bsc_tlo813 As Point3d = PolarPoint(bsc_tlo812, kut0, 300)
                                                Dim bsc_tlo_txt813 As New DBText
                                                bsc_tlo_txt813.SetDatabaseDefaults(db)
                                                bsc_tlo_txt813.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt813.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt813.AlignmentPoint = bsc_tlo813
                                                bsc_tlo_txt813.Rotation = 0
                                                bsc_tlo_txt813.Height = 18
                                                bsc_tlo_txt813.WidthFactor = 0.8
                                                bsc_tlo_txt813.TextString = out_kolicina_v
                                                bsc_tlo_txt813.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt813.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt813)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt813, True)
                                            End If
                                            Dim bsc_tlo811c As New Point3d(bsc_tlo_red.X - 240, bsc_tlo_red.Y, 0)
                                            If i = 15 Then
                                                Dim bsc_tlo_txt811p5 As New DBText
                                                bsc_tlo_txt811p5.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811p5.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt811p5.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811p5.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt811p5.Rotation = 0
                                                bsc_tlo_txt811p5.Height = 18
                                                bsc_tlo_txt811p5.WidthFactor = 0.8
                                                ' This row prints the same running total as the DIN
                                                ' table's first summary row, only labelled "DU
                                                ' UKUPNO".
                                                bsc_tlo_txt811p5.TextString = "DU UKUPNO"
                                                bsc_tlo_txt811p5.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt811p5.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811p5)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811p5, True)

                                                Dim bsc_tlo811p51 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt811p51 As New DBText
                                                bsc_tlo_txt811p51.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811p51.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt811p51.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811p51.AlignmentPoint = bsc_tlo811p51
                                                bsc_tlo_txt811p51.Rotation = 0
                                                bsc_tlo_txt811p51.Height = 18
                                                bsc_tlo_txt811p51.WidthFactor = 0.8
                                                bsc_tlo_txt811p51.TextString = bsc_tlo_sc5
                                                bsc_tlo_txt811p51.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt811p51.ColorIndex = 4
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811p51)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811p51, True)
                                            End If
                                            If i = 16 Then
                                                Dim bsc_tlo_txt812p5 As New DBText
                                                bsc_tlo_txt812p5.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p5.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p5.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p5.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p5.Rotation = 0
                                                bsc_tlo_txt812p5.Height = 18
                                                bsc_tlo_txt812p5.WidthFactor = 0.8
                                                bsc_tlo_txt812p5.TextString = "PROTOK SANITARNE ODVODNJE"
                                                bsc_tlo_txt812p5.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p5.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p5)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p5, True)

                                                Dim bsc_tlo812p51 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p51 As New DBText
                                                bsc_tlo_txt812p51.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p51.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p51.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p51.AlignmentPoint = bsc_tlo812p51
                                                bsc_tlo_txt812p51.Rotation = 0
                                                bsc_tlo_txt812p51.Height = 18
                                                bsc_tlo_txt812p51.WidthFactor = 0.8
                                                ' The sanitary flow is printed from the stored text
                                                ' in this branch too.
                                                bsc_tlo_txt812p51.TextString = bsc_dana20 & " l/s"
                                                bsc_tlo_txt812p51.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p51.ColorIndex = 30
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p51)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p51, True)
                                            End If
                                            If i = 17 Then
                                                ' This is the same intensity calculation as in the
                                                ' DIN branch, with the same zero-area fallback
                                                ' below.
                                                Dim intenzitet_oborina As Double = Math.Round(CDbl(bsc_dana18) - CDbl(bsc_dana20), 3) / CDbl(bsc_dana24)
                                                intenzitet_oborina = Math.Round(intenzitet_oborina, 3)
                                                If CDbl(bsc_dana24) = 0 Then
                                                    intenzitet_oborina = 0
                                                End If
                                                Dim bsc_tlo_txt812p52 As New DBText
                                                bsc_tlo_txt812p52.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p52.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p52.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p52.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p52.Rotation = 0
                                                bsc_tlo_txt812p52.Height = 18
                                                bsc_tlo_txt812p52.WidthFactor = 0.8
                                                bsc_tlo_txt812p52.TextString = "INTENZITET OBORINA"
                                                bsc_tlo_txt812p52.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p52.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p52)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p52, True)

                                                Dim bsc_tlo812p52 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p52b As New DBText
                                                bsc_tlo_txt812p52b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p52b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p52b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p52b.AlignmentPoint = bsc_tlo812p52
                                                bsc_tlo_txt812p52b.Rotation = 0
                                                bsc_tlo_txt812p52b.Height = 18
                                                bsc_tlo_txt812p52b.WidthFactor = 0.8
                                                ' The result is printed with the current culture. An
                                                ' area of 0 shows "0 l/s/ha".
                                                bsc_tlo_txt812p52b.TextString = intenzitet_oborina & " l/s/ha"
                                                bsc_tlo_txt812p52b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p52b.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p52b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p52b, True)
                                            End If
                                            If i = 18 Then
                                                Dim bsc_tlo_txt812p53 As New DBText
                                                bsc_tlo_txt812p53.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p53.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p53.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p53.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p53.Rotation = 0
                                                bsc_tlo_txt812p53.Height = 18
                                                bsc_tlo_txt812p53.WidthFactor = 0.8
                                                bsc_tlo_txt812p53.TextString = "POVRŠINA ODVODNJE"
                                                bsc_tlo_txt812p53.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p53.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p53)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p53, True)

                                                Dim bsc_tlo812p53 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p53b As New DBText
                                                bsc_tlo_txt812p53b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p53b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p53b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p53b.AlignmentPoint = bsc_tlo812p53
                                                bsc_tlo_txt812p53b.Rotation = 0
                                                bsc_tlo_txt812p53b.Height = 18
                                                bsc_tlo_txt812p53b.WidthFactor = 0.8
                                                bsc_tlo_txt812p53b.TextString = bsc_dana24 & " ha"
                                                bsc_tlo_txt812p53b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p53b.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p53b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p53b, True)
                                            End If
                                            If i = 19 Then
                                                ' The rain flow here is computed exactly as in the
                                                ' DIN branch, so both tables show the same figure
                                                ' for the same tag.
                                                Dim protok_oborinski As Double = CDbl(bsc_dana18) - CDbl(bsc_dana20)
                                                protok_oborinski = Math.Round(protok_oborinski, 3)
                                                Dim bsc_tlo_txt812p54 As New DBText
                                                bsc_tlo_txt812p54.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p54.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p54.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p54.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p54.Rotation = 0
                                                bsc_tlo_txt812p54.Height = 18
                                                bsc_tlo_txt812p54.WidthFactor = 0.8
                                                bsc_tlo_txt812p54.TextString = "PROTOK OBORINSKE ODVODNJE (Q = r * A * C)"
                                                bsc_tlo_txt812p54.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p54.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p54)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p54, True)

                                                Dim bsc_tlo812p54 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p54b As New DBText
                                                bsc_tlo_txt812p54b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p54b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p54b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p54b.AlignmentPoint = bsc_tlo812p54
                                                bsc_tlo_txt812p54b.Rotation = 0
                                                bsc_tlo_txt812p54b.Height = 18
                                                bsc_tlo_txt812p54b.WidthFactor = 0.8
                                                bsc_tlo_txt812p54b.TextString = protok_oborinski.ToString & " l/s"
                                                bsc_tlo_txt812p54b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p54b.ColorIndex = 5
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p54b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p54b, True)
                                            End If
                                            If i = 20 Then
                                                Dim bsc_tlo_txt812p55 As New DBText
                                                bsc_tlo_txt812p55.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p55.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p55.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p55.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p55.Rotation = 0
                                                bsc_tlo_txt812p55.Height = 18
                                                bsc_tlo_txt812p55.WidthFactor = 0.8
                                                bsc_tlo_txt812p55.TextString = "UKUPAN PROTOK"
                                                bsc_tlo_txt812p55.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p55.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p55)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p55, True)

                                                Dim bsc_tlo812p55 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p55b As New DBText
                                                bsc_tlo_txt812p55b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p55b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p55b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p55b.AlignmentPoint = bsc_tlo812p55
                                                bsc_tlo_txt812p55b.Rotation = 0
                                                bsc_tlo_txt812p55b.Height = 18
                                                bsc_tlo_txt812p55b.WidthFactor = 0.8
                                                ' The total flow is again printed as stored text,
                                                ' not recomputed from the sanitary and rain figures.
                                                bsc_tlo_txt812p55b.TextString = bsc_dana18 & " l/s"
                                                bsc_tlo_txt812p55b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p55b.ColorIndex = 1
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p55b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p55b, True)
                                            End If
                                            If i = 21 Then
                                                Dim bsc_tlo_txt812p56 As New DBText
                                                bsc_tlo_txt812p56.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p56.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p56.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p56.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p56.Rotation = 0
                                                bsc_tlo_txt812p56.Height = 18
                                                bsc_tlo_txt812p56.WidthFactor = 0.8
                                                bsc_tlo_txt812p56.TextString = "ODABRANI PROFIL CIJEVI"
                                                bsc_tlo_txt812p56.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p56.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p56)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p56, True)

                                                Dim bsc_tlo812p56 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1000)
                                                Dim bsc_tlo_txt812p56b As New DBText
                                                bsc_tlo_txt812p56b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p56b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p56b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p56b.AlignmentPoint = bsc_tlo812p56
                                                bsc_tlo_txt812p56b.Rotation = 0
                                                bsc_tlo_txt812p56b.Height = 18
                                                bsc_tlo_txt812p56b.WidthFactor = 0.8
                                                ' The pipe size row is the last row of the HRN EN
                                                ' table, at i = 21.
                                                bsc_tlo_txt812p56b.TextString = "DN " & bsc_dana19
                                                bsc_tlo_txt812p56b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p56b.ColorIndex = 2
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p56b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p56b, True)
                                            End If
                                        End If
                                        ' Moving red_gore_lijevo to the bottom-left corner of the
                                        ' drawn row is what stacks the next row underneath.
                                        ' Skipped rows never reach this line, so they leave no
                                        ' gap.
                                        red_gore_lijevo = bsc_tlo81
                                        bsc_tlo71 = bsc_tlo82
                                        bsc_tlo72 = bsc_tlo83
                                        bsc_tlo73 = bsc_tlo84
                                        bsc_tlo74 = bsc_tlo85
                                    End If
                                Next
                            End If

                            ' SAMING needs two more records on the tag: ISSproracunK1 fills P0 to
                            ' P24 and ISSproracunK2 fills G0 to G24. Both are read and converted
                            ' before the insertion point is asked for. A tag missing either record
                            ' ends the command without a point prompt and with nothing drawn.
                            If bsc_dana17 = "S" Then ' SAMING
                                ' ISSproracunK1 and ISSproracunK2 are registered, read and
                                ' converted only here. A tag without them therefore still produces
                                ' DIN and HRN EN tables.
                                Dim acRegAppTbl1 As RegAppTable
                                acRegAppTbl1 = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                                If acRegAppTbl1.Has("ISSproracunK1") = False Then
                                    acRegAppTbl1.UpgradeOpen()
                                    Dim acRegAppTblRec1 As New RegAppTableRecord
                                    acRegAppTblRec1.Name = "ISSproracunK1"
                                    acRegAppTbl1.Add(acRegAppTblRec1)
                                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec1, True)
                                End If
                                'Slijedi kod koji dohvaca vrijednosti upisanih Xdata podataka
                                ci = 0
                                ' ci was reset on the line above, so the P slots line up with
                                ' entries 1 to 25 of this record.
                                Dim rb1 As ResultBuffer = ent.GetXDataForApplication("ISSproracunK1")

                                ' If the object has no XData attached then "rb1" will be Nothing - this will cause error if we try to
                                ' iterate so we'll just check for Nothing
                                If rb1 Is Nothing Then
                                    ' This exit drops every name registered in this run,
                                    ' ISSproracun and ISSproracunK included, because the whole
                                    ' transaction is disposed without Commit.
                                    acRegAppTbl1.Dispose()
                                    acTrans.Dispose()
                                    Return
                                End If

                                Dim tv1 As TypedValue
                                ' This is the same positional read as for ISSproracun: the
                                ' application name at position 0 is skipped, and entry n goes to
                                ' P(n - 1).
                                For Each tv1 In rb1
                                    ' Example: a record holding the name followed by 50 and 30
                                    ' sets P0 = "50" and P1 = "30", and P2 to P24 keep "0".
                                    If ci = 1 Then
                                        P0 = tv1.Value.ToString
                                    End If
                                    If ci = 2 Then
                                        P1 = tv1.Value.ToString
                                    End If
                                    If ci = 3 Then
                                        P2 = tv1.Value.ToString
                                    End If
                                    If ci = 4 Then
                                        P3 = tv1.Value.ToString
                                    End If
                                    If ci = 5 Then
                                        P4 = tv1.Value.ToString
                                    End If
                                    If ci = 6 Then
                                        P5 = tv1.Value.ToString
                                    End If
                                    If ci = 7 Then
                                        P6 = tv1.Value.ToString
                                    End If
                                    If ci = 8 Then
                                        P7 = tv1.Value.ToString
                                    End If
                                    If ci = 9 Then
                                        P8 = tv1.Value.ToString
                                    End If
                                    If ci = 10 Then
                                        P9 = tv1.Value.ToString
                                    End If
                                    If ci = 11 Then
                                        P10 = tv1.Value.ToString
                                    End If
                                    If ci = 12 Then
                                        P11 = tv1.Value.ToString
                                    End If
                                    If ci = 13 Then
                                        P12 = tv1.Value.ToString
                                    End If
                                    If ci = 14 Then
                                        P13 = tv1.Value.ToString
                                    End If
                                    If ci = 15 Then
                                        P14 = tv1.Value.ToString
                                    End If
                                    If ci = 16 Then
                                        P15 = tv1.Value.ToString
                                    End If
                                    If ci = 17 Then
                                        P16 = tv1.Value.ToString
                                    End If
                                    If ci = 18 Then
                                        P17 = tv1.Value.ToString
                                    End If
                                    If ci = 19 Then
                                        P18 = tv1.Value.ToString
                                    End If
                                    If ci = 20 Then
                                        P19 = tv1.Value.ToString
                                    End If
                                    If ci = 21 Then
                                        P20 = tv1.Value.ToString
                                    End If
                                    If ci = 22 Then
                                        P21 = tv1.Value.ToString
                                    End If
                                    If ci = 23 Then
                                        P22 = tv1.Value.ToString
                                    End If
                                    If ci = 24 Then
                                        P23 = tv1.Value.ToString
                                    End If
                                    If ci = 25 Then
                                        P24 = tv1.Value.ToString
                                    End If
                                    ci = ci + 1
                                Next
                                ' The P group gets the same separator rewrite, for the same
                                ' culture reason.
                                If Mid(separator.ToString, 2, 1) = "." Then
                                    P0 = P0.Replace(",", ".")
                                    P1 = P1.Replace(",", ".")
                                    P2 = P2.Replace(",", ".")
                                    P3 = P3.Replace(",", ".")
                                    P4 = P4.Replace(",", ".")
                                    P5 = P5.Replace(",", ".")
                                    P6 = P6.Replace(",", ".")
                                    P7 = P7.Replace(",", ".")
                                    P8 = P8.Replace(",", ".")
                                    P9 = P9.Replace(",", ".")
                                    P10 = P10.Replace(",", ".")
                                    P11 = P11.Replace(",", ".")
                                    P12 = P12.Replace(",", ".")
                                    P13 = P13.Replace(",", ".")
                                    P14 = P14.Replace(",", ".")
                                    P15 = P15.Replace(",", ".")
                                    P16 = P16.Replace(",", ".")
                                    P17 = P17.Replace(",", ".")
                                    P18 = P18.Replace(",", ".")
                                    P19 = P19.Replace(",", ".")
                                    P20 = P20.Replace(",", ".")
                                    P21 = P21.Replace(",", ".")
                                    P22 = P22.Replace(",", ".")
                                    P23 = P23.Replace(",", ".")
                                    P24 = P24.Replace(",", ".")
                                End If
                                ' Under a comma culture, a P value such as "12.5" becomes "12,5"
                                ' before conversion.
                                If Mid(separator.ToString, 2, 1) = "," Then
                                    P0 = P0.Replace(".", ",")
                                    P1 = P1.Replace(".", ",")
                                    P2 = P2.Replace(".", ",")
                                    P3 = P3.Replace(".", ",")
                                    P4 = P4.Replace(".", ",")
                                    P5 = P5.Replace(".", ",")
                                    P6 = P6.Replace(".", ",")
                                    P7 = P7.Replace(".", ",")
                                    P8 = P8.Replace(".", ",")
                                    P9 = P9.Replace(".", ",")
                                    P10 = P10.Replace(".", ",")
                                    P11 = P11.Replace(".", ",")
                                    P12 = P12.Replace(".", ",")
                                    P13 = P13.Replace(".", ",")
                                    P14 = P14.Replace(".", ",")
                                    P15 = P15.Replace(".", ",")
                                    P16 = P16.Replace(".", ",")
                                    P17 = P17.Replace(".", ",")
                                    P18 = P18.Replace(".", ",")
                                    P19 = P19.Replace(".", ",")
                                    P20 = P20.Replace(".", ",")
                                    P21 = P21.Replace(".", ",")
                                    P22 = P22.Replace(".", ",")
                                    P23 = P23.Replace(".", ",")
                                    P24 = P24.Replace(".", ",")
                                End If
                                ' P0f to P13f pair with fixture rows 1 to 14. A non-numeric entry
                                ' throws here and the transaction is rolled back.
                                P0f = P0
                                P1f = P1
                                P2f = P2
                                P3f = P3
                                P4f = P4
                                P5f = P5
                                P6f = P6
                                P7f = P7
                                P8f = P8
                                P9f = P9
                                P10f = P10
                                P11f = P11
                                P12f = P12
                                P13f = P13

                                Dim acRegAppTbl2 As RegAppTable
                                ' The registered application table is fetched a fourth time, for
                                ' ISSproracunK2, with the same register-if-missing step.
                                acRegAppTbl2 = acTrans.GetObject(db.RegAppTableId, OpenMode.ForRead)
                                If acRegAppTbl2.Has("ISSproracunK2") = False Then
                                    acRegAppTbl2.UpgradeOpen()
                                    Dim acRegAppTblRec2 As New RegAppTableRecord
                                    acRegAppTblRec2.Name = "ISSproracunK2"
                                    acRegAppTbl2.Add(acRegAppTblRec2)
                                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec2, True)
                                End If
                                'Slijedi kod koji dohvaca vrijednosti upisanih Xdata podataka
                                ci = 0
                                ' ci is reset again on the line above, so the G slots also start
                                ' at entry 1.
                                Dim rb2 As ResultBuffer = ent.GetXDataForApplication("ISSproracunK2")

                                ' If the object has no XData attached then "rb2" will be Nothing - this will cause error if we try to
                                ' iterate so we'll just check for Nothing
                                If rb2 Is Nothing Then
                                    ' A missing ISSproracunK2 record ends the command after the P
                                    ' values have been read. Nothing is drawn, and no registration
                                    ' from this run is kept.
                                    acRegAppTbl2.Dispose()
                                    acTrans.Dispose()
                                    Return
                                End If

                                Dim tv2 As TypedValue
                                ' G0 to G24 are filled from ISSproracunK2 in the same way.
                                For Each tv2 In rb2
                                    ' Example: a record holding the name followed by 0.2 and 0.5
                                    ' sets G0 = "0.2" and G1 = "0.5". Paired with P1 = "30" and a
                                    ' count of 2 in bsc_dana1, the second fixture row gets Q = 2 ×
                                    ' 30 × 0.5 / 100 = 0.3.
                                    If ci = 1 Then
                                        G0 = tv2.Value.ToString
                                    End If
                                    If ci = 2 Then
                                        G1 = tv2.Value.ToString
                                    End If
                                    If ci = 3 Then
                                        G2 = tv2.Value.ToString
                                    End If
                                    If ci = 4 Then
                                        G3 = tv2.Value.ToString
                                    End If
                                    If ci = 5 Then
                                        G4 = tv2.Value.ToString
                                    End If
                                    If ci = 6 Then
                                        G5 = tv2.Value.ToString
                                    End If
                                    If ci = 7 Then
                                        G6 = tv2.Value.ToString
                                    End If
                                    If ci = 8 Then
                                        G7 = tv2.Value.ToString
                                    End If
                                    If ci = 9 Then
                                        G8 = tv2.Value.ToString
                                    End If
                                    If ci = 10 Then
                                        G9 = tv2.Value.ToString
                                    End If
                                    If ci = 11 Then
                                        G10 = tv2.Value.ToString
                                    End If
                                    If ci = 12 Then
                                        G11 = tv2.Value.ToString
                                    End If
                                    If ci = 13 Then
                                        G12 = tv2.Value.ToString
                                    End If
                                    If ci = 14 Then
                                        G13 = tv2.Value.ToString
                                    End If
                                    If ci = 15 Then
                                        G14 = tv2.Value.ToString
                                    End If
                                    If ci = 16 Then
                                        G15 = tv2.Value.ToString
                                    End If
                                    If ci = 17 Then
                                        G16 = tv2.Value.ToString
                                    End If
                                    If ci = 18 Then
                                        G17 = tv2.Value.ToString
                                    End If
                                    If ci = 19 Then
                                        G18 = tv2.Value.ToString
                                    End If
                                    If ci = 20 Then
                                        G19 = tv2.Value.ToString
                                    End If
                                    If ci = 21 Then
                                        G20 = tv2.Value.ToString
                                    End If
                                    If ci = 22 Then
                                        G21 = tv2.Value.ToString
                                    End If
                                    If ci = 23 Then
                                        G22 = tv2.Value.ToString
                                    End If
                                    If ci = 24 Then
                                        G23 = tv2.Value.ToString
                                    End If
                                    If ci = 25 Then
                                        G24 = tv2.Value.ToString
                                    End If
                                    ci = ci + 1
                                Next
                                ' The G strings get the same separator rewrite as the other three
                                ' groups.
                                If Mid(separator.ToString, 2, 1) = "." Then
                                    G0 = G0.Replace(",", ".")
                                    G1 = G1.Replace(",", ".")
                                    G2 = G2.Replace(",", ".")
                                    G3 = G3.Replace(",", ".")
                                    G4 = G4.Replace(",", ".")
                                    G5 = G5.Replace(",", ".")
                                    G6 = G6.Replace(",", ".")
                                    G7 = G7.Replace(",", ".")
                                    G8 = G8.Replace(",", ".")
                                    G9 = G9.Replace(",", ".")
                                    G10 = G10.Replace(",", ".")
                                    G11 = G11.Replace(",", ".")
                                    G12 = G12.Replace(",", ".")
                                    G13 = G13.Replace(",", ".")
                                    G14 = G14.Replace(",", ".")
                                    G15 = G15.Replace(",", ".")
                                    G16 = G16.Replace(",", ".")
                                    G17 = G17.Replace(",", ".")
                                    G18 = G18.Replace(",", ".")
                                    G19 = G19.Replace(",", ".")
                                    G20 = G20.Replace(",", ".")
                                    G21 = G21.Replace(",", ".")
                                    G22 = G22.Replace(",", ".")
                                    G23 = G23.Replace(",", ".")
                                    G24 = G24.Replace(",", ".")
                                End If
                                If Mid(separator.ToString, 2, 1) = "," Then
                                    G0 = G0.Replace(".", ",")
                                    G1 = G1.Replace(".", ",")
                                    G2 = G2.Replace(".", ",")
                                    G3 = G3.Replace(".", ",")
                                    G4 = G4.Replace(".", ",")
                                    G5 = G5.Replace(".", ",")
                                    G6 = G6.Replace(".", ",")
                                    G7 = G7.Replace(".", ",")
                                    G8 = G8.Replace(".", ",")
                                    G9 = G9.Replace(".", ",")
                                    G10 = G10.Replace(".", ",")
                                    G11 = G11.Replace(".", ",")
                                    G12 = G12.Replace(".", ",")
                                    G13 = G13.Replace(".", ",")
                                    G14 = G14.Replace(".", ",")
                                    G15 = G15.Replace(".", ",")
                                    G16 = G16.Replace(".", ",")
                                    G17 = G17.Replace(".", ",")
                                    G18 = G18.Replace(".", ",")
                                    G19 = G19.Replace(".", ",")
                                    G20 = G20.Replace(".", ",")
                                    G21 = G21.Replace(".", ",")
                                    G22 = G22.Replace(".", ",")
                                    G23 = G23.Replace(".", ",")
                                    G24 = G24.Replace(".", ",")
                                End If
                                ' G0f to G13f also pair with fixture rows 1 to 14.
                                G0f = G0
                                G1f = G1
                                G2f = G2
                                G3f = G3
                                G4f = G4
                                G5f = G5
                                G6f = G6
                                G7f = G7
                                G8f = G8
                                G9f = G9
                                G10f = G10
                                G11f = G11
                                G12f = G12
                                G13f = G13

                                ' The insertion point is asked for only after all four records
                                ' have been read and converted. A conversion failure therefore
                                ' ends the command before the user picks anything.
                                Dim ppo As New PromptPointOptions("")
                                ppo.Message = vbLf & "Oznacite gornju lijevu tocku ubacaja izracuna: "
                                ppo.UseBasePoint = False
                                ' The point prompt and its Cancel handling are the same as in the
                                ' other branches.
                                Dim ppr As PromptPointResult = doc.Editor.GetPoint(ppo)
                                Dim odabrana_tocka As Point3d = ppr.Value
                                Dim ishodiste As Point3d = New Point3d(odabrana_tocka.X, odabrana_tocka.Y, 0)
                                ' Cancel leaves through the Using block without Commit, so no part
                                ' of the SAMING table is drawn.
                                If ppr.Status = PromptStatus.Cancel Then
                                    Exit Sub
                                End If
                                ' The SAMING table is 2300 wide to fit seven columns; the title
                                ' band is again 50 high.
                                Dim red_gore_lijevo As Point3d = PolarPoint(ishodiste, kut270, 50)
                                Dim naslov_gore_desno As Point3d = PolarPoint(ishodiste, kut0, 2300)
                                Dim naslov_dolje_desno As Point3d = PolarPoint(naslov_gore_desno, kut270, 50)
                                ' The title band lines are built as in the other two branches,
                                ' only 2300 long.
                                Dim new_line_1 As Line = New Line(ishodiste, naslov_gore_desno)
                                new_line_1.SetDatabaseDefaults(db)
                                new_line_1.Visible = True
                                new_line_1.Layer = "ISScad_PRORACUN"
                                new_line_1.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_1)
                                acTrans.AddNewlyCreatedDBObject(new_line_1, True)
                                Dim new_line_2 As Line = New Line(ishodiste, red_gore_lijevo)
                                new_line_2.SetDatabaseDefaults(db)
                                new_line_2.Visible = True
                                new_line_2.Layer = "ISScad_PRORACUN"
                                new_line_2.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_2)
                                acTrans.AddNewlyCreatedDBObject(new_line_2, True)
                                Dim new_line_4 As Line = New Line(naslov_dolje_desno, naslov_gore_desno)
                                new_line_4.SetDatabaseDefaults(db)
                                new_line_4.Visible = True
                                new_line_4.Layer = "ISScad_PRORACUN"
                                new_line_4.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_4)
                                acTrans.AddNewlyCreatedDBObject(new_line_4, True)
                                Dim new_line_5 As Line = New Line(red_gore_lijevo, naslov_dolje_desno)
                                new_line_5.SetDatabaseDefaults(db)
                                new_line_5.Visible = True
                                new_line_5.Layer = "ISScad_PRORACUN"
                                new_line_5.ColorIndex = 7
                                acBlkTblRec.AppendEntity(new_line_5)
                                acTrans.AddNewlyCreatedDBObject(new_line_5, True)

                                ' Unlike the DIN and HRN EN titles, the SAMING title shows no q
                                ' value.
                                Dim bsc_tlo_naslov As String = "POZICIJA " + bsc_dana16 + " - PRORACUN ODVODNJE PREMA SAMINGU"
                                ' The title is placed as in the other branches, 10 in and 25 down
                                ' from the picked point.
                                Dim bsc_tlo_ins As New Point3d(ishodiste.X + 10, ishodiste.Y - 25, 0)
                                Dim bsc_tlo_txt As New DBText
                                bsc_tlo_txt.SetDatabaseDefaults(db)
                                bsc_tlo_txt.HorizontalMode = TextHorizontalMode.TextLeft
                                bsc_tlo_txt.VerticalMode = TextVerticalMode.TextVerticalMid
                                bsc_tlo_txt.AlignmentPoint = bsc_tlo_ins
                                bsc_tlo_txt.Rotation = 0
                                bsc_tlo_txt.Height = 18
                                bsc_tlo_txt.WidthFactor = 0.8
                                bsc_tlo_txt.TextString = bsc_tlo_naslov
                                bsc_tlo_txt.Layer = "ISScad_PRORACUN"
                                bsc_tlo_txt.ColorIndex = 3
                                acBlkTblRec.AppendEntity(bsc_tlo_txt)
                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt, True)

                                ' The SAMING column headings are centred at 250, 650, 950, 1250,
                                ' 1550, 1850 and 2150 from the left edge. These are the middles of
                                ' the columns bounded by the dividers at 500, 800, 1100, 1400,
                                ' 1700, 2000 and 2300.
                                If tlo_zbir <> 0 Then
                                    Dim bsc_tlo6 As New Point3d(ishodiste.X + 250, ishodiste.Y - 100, 0)
                                    Dim bsc_tlo_txt6 As New DBText
                                    bsc_tlo_txt6.SetDatabaseDefaults(db)
                                    bsc_tlo_txt6.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt6.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt6.AlignmentPoint = bsc_tlo6
                                    bsc_tlo_txt6.Rotation = 0
                                    bsc_tlo_txt6.Height = 25
                                    bsc_tlo_txt6.WidthFactor = 0.8
                                    bsc_tlo_txt6.TextString = "NAZIV IZLJEVNOG MJESTA"
                                    bsc_tlo_txt6.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt6.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt6)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt6, True)

                                    ' The heading chain starts at 250 and steps 400, then 300 five
                                    ' times, reaching 650, 950, 1250, 1550, 1850 and 2150.
                                    Dim bsc_tlo61 As Point3d = PolarPoint(bsc_tlo6, kut0, 400)
                                    Dim bsc_tlo_txt61 As New DBText
                                    bsc_tlo_txt61.SetDatabaseDefaults(db)
                                    bsc_tlo_txt61.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt61.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt61.AlignmentPoint = bsc_tlo61
                                    bsc_tlo_txt61.Rotation = 0
                                    bsc_tlo_txt61.Height = 25
                                    bsc_tlo_txt61.WidthFactor = 0.8
                                    bsc_tlo_txt61.TextString = "BROJ IZ. MJESTA (No)"
                                    bsc_tlo_txt61.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt61.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt61)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt61, True)

                                    Dim bsc_tlo62 As Point3d = PolarPoint(bsc_tlo61, kut0, 300)
                                    Dim bsc_tlo_txt62 As New DBText
                                    bsc_tlo_txt62.SetDatabaseDefaults(db)
                                    bsc_tlo_txt62.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt62.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt62.AlignmentPoint = bsc_tlo62
                                    bsc_tlo_txt62.Rotation = 0
                                    bsc_tlo_txt62.Height = 25
                                    bsc_tlo_txt62.WidthFactor = 0.8
                                    bsc_tlo_txt62.TextString = "FAKTOR Ke"
                                    bsc_tlo_txt62.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt62.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt62)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt62, True)

                                    Dim bsc_tlo63 As Point3d = PolarPoint(bsc_tlo62, kut0, 300)
                                    Dim bsc_tlo_txt63 As New DBText
                                    bsc_tlo_txt63.SetDatabaseDefaults(db)
                                    bsc_tlo_txt63.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt63.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt63.AlignmentPoint = bsc_tlo63
                                    bsc_tlo_txt63.Rotation = 0
                                    bsc_tlo_txt63.Height = 25
                                    bsc_tlo_txt63.WidthFactor = 0.8
                                    bsc_tlo_txt63.TextString = "No*Ke"
                                    bsc_tlo_txt63.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt63.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt63)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt63, True)

                                    Dim bsc_tlo64 As Point3d = PolarPoint(bsc_tlo63, kut0, 300)
                                    Dim bsc_tlo_txt64 As New DBText
                                    bsc_tlo_txt64.SetDatabaseDefaults(db)
                                    bsc_tlo_txt64.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt64.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt64.AlignmentPoint = bsc_tlo64
                                    bsc_tlo_txt64.Rotation = 0
                                    bsc_tlo_txt64.Height = 25
                                    bsc_tlo_txt64.WidthFactor = 0.8
                                    ' Under these headings each fixture row prints, from the left:
                                    ' the fixture name, the count, its bsc56-group value, the
                                    ' count times that value, the P value, the G value and the
                                    ' computed Q. The P value therefore sits under Po [%], the G
                                    ' value under Qo [l/s], and count * P * G / 100 under Q [l/s].
                                    bsc_tlo_txt64.TextString = "Po [%]"
                                    bsc_tlo_txt64.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt64.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt64)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt64, True)

                                    Dim bsc_tlo65 As Point3d = PolarPoint(bsc_tlo64, kut0, 300)
                                    Dim bsc_tlo_txt65 As New DBText
                                    bsc_tlo_txt65.SetDatabaseDefaults(db)
                                    bsc_tlo_txt65.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt65.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt65.AlignmentPoint = bsc_tlo65
                                    bsc_tlo_txt65.Rotation = 0
                                    bsc_tlo_txt65.Height = 25
                                    bsc_tlo_txt65.WidthFactor = 0.8
                                    bsc_tlo_txt65.TextString = "Qo [l/s]"
                                    bsc_tlo_txt65.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt65.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt65)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt65, True)

                                    Dim bsc_tlo66 As Point3d = PolarPoint(bsc_tlo65, kut0, 300)
                                    Dim bsc_tlo_txt66 As New DBText
                                    bsc_tlo_txt66.SetDatabaseDefaults(db)
                                    bsc_tlo_txt66.HorizontalMode = TextHorizontalMode.TextCenter
                                    bsc_tlo_txt66.VerticalMode = TextVerticalMode.TextVerticalMid
                                    bsc_tlo_txt66.AlignmentPoint = bsc_tlo66
                                    bsc_tlo_txt66.Rotation = 0
                                    bsc_tlo_txt66.Height = 25
                                    bsc_tlo_txt66.WidthFactor = 0.8
                                    bsc_tlo_txt66.TextString = "Q [l/s])"
                                    bsc_tlo_txt66.Layer = "ISScad_PRORACUN"
                                    bsc_tlo_txt66.ColorIndex = 7
                                    acBlkTblRec.AppendEntity(bsc_tlo_txt66)
                                    acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt66, True)
                                End If

                                ' The row counter and running total are declared as in the other
                                ' branches. The loop below advances bsc_tlo_sc4 only for drawn
                                ' rows.
                                Dim bsc_tlo_sc4 As Integer = 0 ' kod naredbe For
                                Dim bsc_tlo_sc5 As String = "0"
                                ' SAMING row plan: i = 0 is the heading row, 1 to 14 are the
                                ' fixture rows, and 15 to 20 are the summary rows for sanitary
                                ' flow, rain intensity, drained area, rain flow, total flow and
                                ' pipe size. There is no total-units row, so each summary item
                                ' sits one i lower than in the DIN and HRN EN loops.
                                For i = 0 To 20
                                    ' These four strings play the same roles as in the other
                                    ' loops. The three declared below are set only in fixture
                                    ' rows.
                                    Dim out_Fz As String = "0"
                                    Dim out_sirina As String = "0"
                                    Dim out_kolicina_h As String = "0"
                                    Dim out_kolicina_v As String = "0"
                                    ' out_Ke and out_No hold the row's P and G values, and out_Qo
                                    ' holds the Q computed from them.
                                    Dim out_Ke As String = "0"
                                    Dim out_No As String = "0"
                                    Dim out_Qo As String = "0"

                                    If i = 0 Then
                                        out_Fz = "1"
                                    End If
                                    ' In SAMING, i > 14 covers the six summary rows, 15 to 20.
                                    If i > 14 Then
                                        out_Fz = "1"
                                    End If
                                    ' Each SAMING fixture case sets the same four strings as a DIN
                                    ' case, plus out_Ke, out_No and out_Qo.
                                    If i = 1 Then
                                        out_Fz = bsc_dana0f.ToString
                                        out_sirina = "WC SKOLJKA"
                                        out_kolicina_h = bsc56f.ToString
                                        out_kolicina_v = CStr(bsc_dana0f * bsc56f)
                                        out_Ke = P0f.ToString
                                        out_No = G0f.ToString
                                        ' Q for a fixture row is count * P * G / 100, so P is
                                        ' taken as a percentage, matching the Po [%] heading.
                                        ' Example: 4 fixtures with P = 50 and G = 0.2 give 4 * 50
                                        ' * 0.2 / 100 = 0.4. The result is rounded to 3 decimals.
                                        ' The count times the bsc56-group value in out_kolicina_v
                                        ' does not enter this figure.
                                        Dim out_pppp As Double = bsc_dana0f * P0f * G0f / 100
                                        ' Math.Round with 3 digits uses the default half-to-even
                                        ' rule, so an exact midpoint such as 0.0625 rounds to
                                        ' 0.062.
                                        out_pppp = Math.Round(out_pppp, 3)
                                        ' ToString formats Q with the current culture, so 0.4
                                        ' prints as "0,4" under a comma culture.
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 2 Then
                                        out_Fz = bsc_dana1f.ToString
                                        out_sirina = "PISOAR"
                                        out_kolicina_h = bsc57f.ToString
                                        out_kolicina_v = CStr(bsc_dana1f * bsc57f)
                                        out_Ke = P1f.ToString
                                        out_No = G1f.ToString
                                        ' Example: a count of 2 with P1 = 30 and G1 = 0.5 gives 2
                                        ' × 30 × 0.5 / 100 = 0.3.
                                        Dim out_pppp As Double = bsc_dana1f * P1f * G1f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 3 Then
                                        out_Fz = bsc_dana2f.ToString
                                        out_sirina = "BIDE"
                                        out_kolicina_h = bsc58f.ToString
                                        out_kolicina_v = CStr(bsc_dana2f * bsc58f)
                                        out_Ke = P2f.ToString
                                        out_No = G2f.ToString
                                        Dim out_pppp As Double = bsc_dana2f * P2f * G2f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 4 Then
                                        out_Fz = bsc_dana3f.ToString
                                        out_sirina = "TUS KADA"
                                        out_kolicina_h = bsc59f.ToString
                                        out_kolicina_v = CStr(bsc_dana3f * bsc59f)
                                        out_Ke = P3f.ToString
                                        out_No = G3f.ToString
                                        Dim out_pppp As Double = bsc_dana3f * P3f * G3f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 5 Then
                                        out_Fz = bsc_dana4f.ToString
                                        out_sirina = "LEZECA KADA"
                                        out_kolicina_h = bsc60f.ToString
                                        out_kolicina_v = CStr(bsc_dana4f * bsc60f)
                                        out_Ke = P4f.ToString
                                        out_No = G4f.ToString
                                        Dim out_pppp As Double = bsc_dana4f * P4f * G4f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 6 Then
                                        out_Fz = bsc_dana5f.ToString
                                        out_sirina = "JAKUZZI"
                                        out_kolicina_h = bsc61f.ToString
                                        out_kolicina_v = CStr(bsc_dana5f * bsc61f)
                                        out_Ke = P5f.ToString
                                        out_No = G5f.ToString
                                        Dim out_pppp As Double = bsc_dana5f * P5f * G5f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 7 Then
                                        out_Fz = bsc_dana6f.ToString
                                        out_sirina = "UMIVAONIK"
                                        out_kolicina_h = bsc62f.ToString
                                        out_kolicina_v = CStr(bsc_dana6f * bsc62f)
                                        out_Ke = P6f.ToString
                                        out_No = G6f.ToString
                                        Dim out_pppp As Double = bsc_dana6f * P6f * G6f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 8 Then
                                        out_Fz = bsc_dana7f.ToString
                                        out_sirina = "RESETKA"
                                        out_kolicina_h = bsc63f.ToString
                                        out_kolicina_v = CStr(bsc_dana7f * bsc63f)
                                        out_Ke = P7f.ToString
                                        out_No = G7f.ToString
                                        Dim out_pppp As Double = bsc_dana7f * P7f * G7f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 9 Then
                                        out_Fz = bsc_dana8f.ToString
                                        out_sirina = "PERILICA RUBLJA"
                                        out_kolicina_h = bsc64f.ToString
                                        out_kolicina_v = CStr(bsc_dana8f * bsc64f)
                                        out_Ke = P8f.ToString
                                        out_No = G8f.ToString
                                        Dim out_pppp As Double = bsc_dana8f * P8f * G8f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 10 Then
                                        out_Fz = bsc_dana9f.ToString
                                        out_sirina = "PERILICA SUDA"
                                        out_kolicina_h = bsc65f.ToString
                                        out_kolicina_v = CStr(bsc_dana9f * bsc65f)
                                        out_Ke = P9f.ToString
                                        out_No = G9f.ToString
                                        Dim out_pppp As Double = bsc_dana9f * P9f * G9f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 11 Then
                                        out_Fz = bsc_dana10f.ToString
                                        out_sirina = "SUDOPER"
                                        out_kolicina_h = bsc66f.ToString
                                        out_kolicina_v = CStr(bsc_dana10f * bsc66f)
                                        out_Ke = P10f.ToString
                                        out_No = G10f.ToString
                                        Dim out_pppp As Double = bsc_dana10f * P10f * G10f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 12 Then
                                        out_Fz = bsc_dana11f.ToString
                                        out_sirina = "TROCCADERO"
                                        out_kolicina_h = bsc67f.ToString
                                        out_kolicina_v = CStr(bsc_dana11f * bsc67f)
                                        out_Ke = P11f.ToString
                                        out_No = G11f.ToString
                                        Dim out_pppp As Double = bsc_dana11f * P11f * G11f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 13 Then
                                        out_Fz = bsc_dana12f.ToString
                                        out_sirina = "KANALICA"
                                        out_kolicina_h = bsc68f.ToString
                                        out_kolicina_v = CStr(bsc_dana12f * bsc68f)
                                        out_Ke = P12f.ToString
                                        out_No = G12f.ToString
                                        Dim out_pppp As Double = bsc_dana12f * P12f * G12f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If
                                    If i = 14 Then
                                        out_Fz = bsc_dana13f.ToString
                                        out_sirina = "KONDENZAT"
                                        out_kolicina_h = bsc69f.ToString
                                        out_kolicina_v = CStr(bsc_dana13f * bsc69f)
                                        out_Ke = P13f.ToString
                                        out_No = G13f.ToString
                                        ' The last fixture row pairs bsc_dana13 with P13 and G13,
                                        ' the 14th entries of both SAMING records.
                                        Dim out_pppp As Double = bsc_dana13f * P13f * G13f / 100
                                        out_pppp = Math.Round(out_pppp, 3)
                                        out_Qo = out_pppp.ToString
                                    End If

                                    ' This is the same zero-count skip as in the other branches,
                                    ' so missing fixtures leave no gap.
                                    If out_Fz <> 0 Then
                                        ' The dividers are at 500 and then every 300 up to 2300
                                        ' from the left edge, and the row bottom is 100 below.
                                        Dim bsc_tlo71 As Point3d = PolarPoint(red_gore_lijevo, kut0, 500)
                                        Dim bsc_tlo72 As Point3d = PolarPoint(bsc_tlo71, kut0, 300)
                                        Dim bsc_tlo73 As Point3d = PolarPoint(bsc_tlo72, kut0, 300)
                                        Dim bsc_tlo74 As Point3d = PolarPoint(bsc_tlo73, kut0, 300)
                                        ' The chain continues past 1400 to 1700, 2000 and 2300 for
                                        ' the three extra SAMING columns, ending at bsc_tlo77.
                                        Dim bsc_tlo75 As Point3d = PolarPoint(bsc_tlo74, kut0, 300)
                                        Dim bsc_tlo76 As Point3d = PolarPoint(bsc_tlo75, kut0, 300)
                                        Dim bsc_tlo77 As Point3d = PolarPoint(bsc_tlo76, kut0, 300)
                                        ' bsc_tlo81 to bsc_tlo88 are the row's eight bottom
                                        ' points, each 100 below the left edge or one of the seven
                                        ' dividers.
                                        Dim bsc_tlo81 As Point3d = PolarPoint(red_gore_lijevo, kut270, 100)
                                        Dim bsc_tlo82 As Point3d = PolarPoint(bsc_tlo71, kut270, 100)
                                        Dim bsc_tlo83 As Point3d = PolarPoint(bsc_tlo72, kut270, 100)
                                        Dim bsc_tlo84 As Point3d = PolarPoint(bsc_tlo73, kut270, 100)
                                        Dim bsc_tlo85 As Point3d = PolarPoint(bsc_tlo74, kut270, 100)
                                        Dim bsc_tlo86 As Point3d = PolarPoint(bsc_tlo75, kut270, 100)
                                        Dim bsc_tlo87 As Point3d = PolarPoint(bsc_tlo76, kut270, 100)
                                        Dim bsc_tlo88 As Point3d = PolarPoint(bsc_tlo77, kut270, 100)

                                        ' The bottom edge spans the full 2300, from bsc_tlo81 to
                                        ' bsc_tlo88.
                                        Dim new_lineeee_1 As Line = New Line(bsc_tlo81, bsc_tlo88)
                                        new_lineeee_1.SetDatabaseDefaults(db)
                                        new_lineeee_1.Visible = True
                                        new_lineeee_1.Layer = "ISScad_PRORACUN"
                                        new_lineeee_1.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_1)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_1, True)
                                        Dim new_lineeee_2 As Line = New Line(red_gore_lijevo, bsc_tlo81)
                                        new_lineeee_2.SetDatabaseDefaults(db)
                                        new_lineeee_2.Visible = True
                                        new_lineeee_2.Layer = "ISScad_PRORACUN"
                                        new_lineeee_2.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_2)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_2, True)
                                        ' Summary rows leave out the dividers from 500 to 1700, so
                                        ' their labels can span the first six columns. The
                                        ' dividers at 2000 and 2300 frame the value column.
                                        If i < 15 Then
                                            ' In fixture rows, 1dod to 5dod draw the dividers at
                                            ' 500, 800, 1100, 1400 and 1700. new_lineeee_3 and
                                            ' new_lineeee_4 below draw the lines at 2000 and 2300
                                            ' in every row.
                                            Dim new_lineeee_1dod As Line = New Line(bsc_tlo71, bsc_tlo82)
                                            new_lineeee_1dod.SetDatabaseDefaults(db)
                                            new_lineeee_1dod.Visible = True
                                            new_lineeee_1dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_1dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_1dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_1dod, True)
                                            Dim new_lineeee_2dod As Line = New Line(bsc_tlo72, bsc_tlo83)
                                            new_lineeee_2dod.SetDatabaseDefaults(db)
                                            new_lineeee_2dod.Visible = True
                                            new_lineeee_2dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_2dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_2dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_2dod, True)
                                            Dim new_lineeee_3dod As Line = New Line(bsc_tlo73, bsc_tlo84)
                                            new_lineeee_3dod.SetDatabaseDefaults(db)
                                            new_lineeee_3dod.Visible = True
                                            new_lineeee_3dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_3dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_3dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_3dod, True)
                                            Dim new_lineeee_4dod As Line = New Line(bsc_tlo74, bsc_tlo85)
                                            new_lineeee_4dod.SetDatabaseDefaults(db)
                                            new_lineeee_4dod.Visible = True
                                            new_lineeee_4dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_4dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_4dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_4dod, True)
                                            Dim new_lineeee_5dod As Line = New Line(bsc_tlo75, bsc_tlo86)
                                            new_lineeee_5dod.SetDatabaseDefaults(db)
                                            new_lineeee_5dod.Visible = True
                                            new_lineeee_5dod.Layer = "ISScad_PRORACUN"
                                            new_lineeee_5dod.ColorIndex = 7
                                            acBlkTblRec.AppendEntity(new_lineeee_5dod)
                                            acTrans.AddNewlyCreatedDBObject(new_lineeee_5dod, True)
                                        End If
                                        ' new_lineeee_3 is the divider at 2000, which is the left
                                        ' edge of the value cell in summary rows.
                                        Dim new_lineeee_3 As Line = New Line(bsc_tlo76, bsc_tlo87)
                                        new_lineeee_3.SetDatabaseDefaults(db)
                                        new_lineeee_3.Visible = True
                                        new_lineeee_3.Layer = "ISScad_PRORACUN"
                                        new_lineeee_3.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_3)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_3, True)
                                        ' new_lineeee_4 is the right edge of the table, at 2300.
                                        Dim new_lineeee_4 As Line = New Line(bsc_tlo77, bsc_tlo88)
                                        new_lineeee_4.SetDatabaseDefaults(db)
                                        new_lineeee_4.Visible = True
                                        new_lineeee_4.Layer = "ISScad_PRORACUN"
                                        new_lineeee_4.ColorIndex = 7
                                        acBlkTblRec.AppendEntity(new_lineeee_4)
                                        acTrans.AddNewlyCreatedDBObject(new_lineeee_4, True)

                                        If i > 0 Then
                                            If i < 15 Then
                                                ' The running total is collected here in the same
                                                ' way as in the other tables.
                                                bsc_tlo_sc5 = CDbl(bsc_tlo_sc5) + CDbl(out_kolicina_v)
                                            End If
                                            bsc_tlo_sc4 = bsc_tlo_sc4 + 1

                                            ' Text row Y follows the same rule as in the other
                                            ' branches: 100 + 100 k below the picked point.
                                            Dim bsc_tlo_red As New Point3d(ishodiste.X + 250, ishodiste.Y - 100 - 100 * bsc_tlo_sc4, 0)
                                            If i < 15 Then
                                                Dim bsc_tlo_txt81 As New DBText
                                                bsc_tlo_txt81.SetDatabaseDefaults(db)
                                                bsc_tlo_txt81.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt81.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt81.AlignmentPoint = bsc_tlo_red
                                                bsc_tlo_txt81.Rotation = 0
                                                bsc_tlo_txt81.Height = 18
                                                bsc_tlo_txt81.WidthFactor = 0.8
                                                bsc_tlo_txt81.TextString = out_sirina
                                                bsc_tlo_txt81.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt81.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt81)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt81, True)

                                                Dim bsc_tlo811 As Point3d = PolarPoint(bsc_tlo_red, kut0, 400)
                                                Dim bsc_tlo_txt811 As New DBText
                                                bsc_tlo_txt811.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt811.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811.AlignmentPoint = bsc_tlo811
                                                bsc_tlo_txt811.Rotation = 0
                                                bsc_tlo_txt811.Height = 18
                                                bsc_tlo_txt811.WidthFactor = 0.8
                                                bsc_tlo_txt811.TextString = out_Fz
                                                bsc_tlo_txt811.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt811.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811, True)

                                                Dim bsc_tlo812 As Point3d = PolarPoint(bsc_tlo811, kut0, 300)
                                                Dim bsc_tlo_txt812 As New DBText
                                                bsc_tlo_txt812.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812.AlignmentPoint = bsc_tlo812
                                                bsc_tlo_txt812.Rotation = 0
                                                bsc_tlo_txt812.Height = 18
                                                bsc_tlo_txt812.WidthFactor = 0.8
                                                bsc_tlo_txt812.TextString = out_kolicina_h
                                                bsc_tlo_txt812.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812, True)

                                                Dim bsc_tlo813 As Point3d = PolarPoint(bsc_tlo812, kut0, 300)
                                                Dim bsc_tlo_txt813 As New DBText
                                                bsc_tlo_txt813.SetDatabaseDefaults(db)
                                                bsc_tlo_txt813.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt813.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt813.AlignmentPoint = bsc_tlo813
                                                bsc_tlo_txt813.Rotation = 0
                                                bsc_tlo_txt813.Height = 18
                                                bsc_tlo_txt813.WidthFactor = 0.8
                                                bsc_tlo_txt813.TextString = out_kolicina_v
                                                bsc_tlo_txt813.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt813.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt813)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt813, True)

                                                ' The three extra value columns are centred at 1550,
                                                ' 1850 and 2150 from the table edge.
                                                Dim bsc_tlo814 As Point3d = PolarPoint(bsc_tlo813, kut0, 300)
                                                Dim bsc_tlo_txt814 As New DBText
                                                bsc_tlo_txt814.SetDatabaseDefaults(db)
                                                bsc_tlo_txt814.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt814.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt814.AlignmentPoint = bsc_tlo814
                                                bsc_tlo_txt814.Rotation = 0
                                                bsc_tlo_txt814.Height = 18
                                                bsc_tlo_txt814.WidthFactor = 0.8
                                                bsc_tlo_txt814.TextString = out_Ke
                                                bsc_tlo_txt814.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt814.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt814)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt814, True)

                                                Dim bsc_tlo815 As Point3d = PolarPoint(bsc_tlo814, kut0, 300)
                                                Dim bsc_tlo_txt815 As New DBText
                                                bsc_tlo_txt815.SetDatabaseDefaults(db)
                                                bsc_tlo_txt815.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt815.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt815.AlignmentPoint = bsc_tlo815
                                                bsc_tlo_txt815.Rotation = 0
                                                bsc_tlo_txt815.Height = 18
                                                bsc_tlo_txt815.WidthFactor = 0.8
                                                bsc_tlo_txt815.TextString = out_No
                                                bsc_tlo_txt815.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt815.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt815)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt815, True)

                                                Dim bsc_tlo816 As Point3d = PolarPoint(bsc_tlo815, kut0, 300)
                                                Dim bsc_tlo_txt816 As New DBText
                                                bsc_tlo_txt816.SetDatabaseDefaults(db)
                                                bsc_tlo_txt816.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt816.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt816.AlignmentPoint = bsc_tlo816
                                                bsc_tlo_txt816.Rotation = 0
                                                bsc_tlo_txt816.Height = 18
                                                bsc_tlo_txt816.WidthFactor = 0.8
                                                ' out_Qo, the rounded Q of this row, goes into the
                                                ' last column, at 2150.
                                                bsc_tlo_txt816.TextString = out_Qo
                                                bsc_tlo_txt816.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt816.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt816)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt816, True)
                                            End If
                                            ' Labels start 10 in from the table edge. Values are
                                            ' centred 1900 right of the first column centre, 2150
                                            ' from the edge, the middle of the last column between
                                            ' 2000 and 2300.
                                            Dim bsc_tlo811c As New Point3d(bsc_tlo_red.X - 240, bsc_tlo_red.Y, 0)
                                            ' In SAMING the first summary row is the sanitary flow
                                            ' from bsc_dana20.
                                            If i = 15 Then
                                                Dim bsc_tlo_txt811p5 As New DBText
                                                bsc_tlo_txt811p5.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811p5.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt811p5.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811p5.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt811p5.Rotation = 0
                                                bsc_tlo_txt811p5.Height = 18
                                                bsc_tlo_txt811p5.WidthFactor = 0.8
                                                bsc_tlo_txt811p5.TextString = "PROTOK SANITARNE ODVODNJE"
                                                bsc_tlo_txt811p5.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt811p5.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811p5)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811p5, True)

                                                Dim bsc_tlo811p51 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1900)
                                                Dim bsc_tlo_txt811p51 As New DBText
                                                bsc_tlo_txt811p51.SetDatabaseDefaults(db)
                                                bsc_tlo_txt811p51.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt811p51.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt811p51.AlignmentPoint = bsc_tlo811p51
                                                bsc_tlo_txt811p51.Rotation = 0
                                                bsc_tlo_txt811p51.Height = 18
                                                bsc_tlo_txt811p51.WidthFactor = 0.8
                                                ' The sanitary flow is the stored text, exactly as
                                                ' in the other tables.
                                                bsc_tlo_txt811p51.TextString = bsc_dana20 & " l/s"
                                                bsc_tlo_txt811p51.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt811p51.ColorIndex = 30
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt811p51)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt811p51, True)
                                            End If
                                            If i = 16 Then
                                                ' This is the same intensity figure and zero-area
                                                ' fallback as in the other branches.
                                                Dim intenzitet_oborina As Double = Math.Round(CDbl(bsc_dana18) - CDbl(bsc_dana20), 3) / CDbl(bsc_dana24)
                                                intenzitet_oborina = Math.Round(intenzitet_oborina, 3)
                                                If CDbl(bsc_dana24) = 0 Then
                                                    intenzitet_oborina = 0
                                                End If
                                                Dim bsc_tlo_txt812p52 As New DBText
                                                bsc_tlo_txt812p52.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p52.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p52.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p52.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p52.Rotation = 0
                                                bsc_tlo_txt812p52.Height = 18
                                                bsc_tlo_txt812p52.WidthFactor = 0.8
                                                bsc_tlo_txt812p52.TextString = "INTENZITET OBORINA"
                                                bsc_tlo_txt812p52.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p52.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p52)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p52, True)

                                                Dim bsc_tlo812p52 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1900)
                                                Dim bsc_tlo_txt812p52b As New DBText
                                                bsc_tlo_txt812p52b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p52b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p52b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p52b.AlignmentPoint = bsc_tlo812p52
                                                bsc_tlo_txt812p52b.Rotation = 0
                                                bsc_tlo_txt812p52b.Height = 18
                                                bsc_tlo_txt812p52b.WidthFactor = 0.8
                                                ' An area of 0 prints an intensity of "0 l/s/ha"
                                                ' here too.
                                                bsc_tlo_txt812p52b.TextString = intenzitet_oborina & " l/s/ha"
                                                bsc_tlo_txt812p52b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p52b.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p52b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p52b, True)
                                            End If
                                            If i = 17 Then
                                                Dim bsc_tlo_txt812p53 As New DBText
                                                bsc_tlo_txt812p53.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p53.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p53.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p53.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p53.Rotation = 0
                                                bsc_tlo_txt812p53.Height = 18
                                                bsc_tlo_txt812p53.WidthFactor = 0.8
                                                bsc_tlo_txt812p53.TextString = "POVRŠINA ODVODNJE"
                                                bsc_tlo_txt812p53.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p53.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p53)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p53, True)

                                                Dim bsc_tlo812p53 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1900)
                                                Dim bsc_tlo_txt812p53b As New DBText
                                                bsc_tlo_txt812p53b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p53b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p53b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p53b.AlignmentPoint = bsc_tlo812p53
                                                bsc_tlo_txt812p53b.Rotation = 0
                                                bsc_tlo_txt812p53b.Height = 18
                                                bsc_tlo_txt812p53b.WidthFactor = 0.8
                                                bsc_tlo_txt812p53b.TextString = bsc_dana24 & " ha"
                                                bsc_tlo_txt812p53b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p53b.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p53b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p53b, True)
                                            End If
                                            If i = 18 Then
                                                ' Rain flow is total minus sanitary, as in the other
                                                ' branches.
                                                Dim protok_oborinski As Double = CDbl(bsc_dana18) - CDbl(bsc_dana20)
                                                protok_oborinski = Math.Round(protok_oborinski, 3)
                                                Dim bsc_tlo_txt812p54 As New DBText
                                                bsc_tlo_txt812p54.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p54.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p54.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p54.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p54.Rotation = 0
                                                bsc_tlo_txt812p54.Height = 18
                                                bsc_tlo_txt812p54.WidthFactor = 0.8
                                                bsc_tlo_txt812p54.TextString = "PROTOK OBORINSKE ODVODNJE (Q = r * A * C)"
                                                bsc_tlo_txt812p54.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p54.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p54)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p54, True)

                                                Dim bsc_tlo812p54 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1900)
                                                Dim bsc_tlo_txt812p54b As New DBText
                                                bsc_tlo_txt812p54b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p54b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p54b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p54b.AlignmentPoint = bsc_tlo812p54
                                                bsc_tlo_txt812p54b.Rotation = 0
                                                bsc_tlo_txt812p54b.Height = 18
                                                bsc_tlo_txt812p54b.WidthFactor = 0.8
                                                bsc_tlo_txt812p54b.TextString = protok_oborinski.ToString & " l/s"
                                                bsc_tlo_txt812p54b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p54b.ColorIndex = 5
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p54b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p54b, True)
                                            End If
                                            If i = 19 Then
                                                Dim bsc_tlo_txt812p55 As New DBText
                                                bsc_tlo_txt812p55.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p55.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p55.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p55.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p55.Rotation = 0
                                                bsc_tlo_txt812p55.Height = 18
                                                bsc_tlo_txt812p55.WidthFactor = 0.8
                                                bsc_tlo_txt812p55.TextString = "UKUPAN PROTOK"
                                                bsc_tlo_txt812p55.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p55.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p55)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p55, True)

                                                Dim bsc_tlo812p55 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1900)
                                                Dim bsc_tlo_txt812p55b As New DBText
                                                bsc_tlo_txt812p55b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p55b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p55b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p55b.AlignmentPoint = bsc_tlo812p55
                                                bsc_tlo_txt812p55b.Rotation = 0
                                                bsc_tlo_txt812p55b.Height = 18
                                                bsc_tlo_txt812p55b.WidthFactor = 0.8
                                                ' The total flow is printed as stored, one row after
                                                ' the rain flow.
                                                bsc_tlo_txt812p55b.TextString = bsc_dana18 & " l/s"
                                                bsc_tlo_txt812p55b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p55b.ColorIndex = 1
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p55b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p55b, True)
                                            End If
                                            If i = 20 Then
                                                Dim bsc_tlo_txt812p56 As New DBText
                                                bsc_tlo_txt812p56.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p56.HorizontalMode = TextHorizontalMode.TextLeft
                                                bsc_tlo_txt812p56.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p56.AlignmentPoint = bsc_tlo811c
                                                bsc_tlo_txt812p56.Rotation = 0
                                                bsc_tlo_txt812p56.Height = 18
                                                bsc_tlo_txt812p56.WidthFactor = 0.8
                                                bsc_tlo_txt812p56.TextString = "ODABRANI PROFIL CIJEVI"
                                                bsc_tlo_txt812p56.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p56.ColorIndex = 7
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p56)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p56, True)

                                                Dim bsc_tlo812p56 As Point3d = PolarPoint(bsc_tlo_red, kut0, 1900)
                                                Dim bsc_tlo_txt812p56b As New DBText
                                                bsc_tlo_txt812p56b.SetDatabaseDefaults(db)
                                                bsc_tlo_txt812p56b.HorizontalMode = TextHorizontalMode.TextCenter
                                                bsc_tlo_txt812p56b.VerticalMode = TextVerticalMode.TextVerticalMid
                                                bsc_tlo_txt812p56b.AlignmentPoint = bsc_tlo812p56
                                                bsc_tlo_txt812p56b.Rotation = 0
                                                bsc_tlo_txt812p56b.Height = 18
                                                bsc_tlo_txt812p56b.WidthFactor = 0.8
                                                ' The pipe size row is the last row of the SAMING
                                                ' table, at i = 20.
                                                bsc_tlo_txt812p56b.TextString = "DN " & bsc_dana19
                                                bsc_tlo_txt812p56b.Layer = "ISScad_PRORACUN"
                                                bsc_tlo_txt812p56b.ColorIndex = 2
                                                acBlkTblRec.AppendEntity(bsc_tlo_txt812p56b)
                                                acTrans.AddNewlyCreatedDBObject(bsc_tlo_txt812p56b, True)
                                            End If
                                        End If
                                        ' Every grid point of the next row is derived from
                                        ' red_gore_lijevo, so advancing it by one row height moves the
                                        ' table down.
                                        red_gore_lijevo = bsc_tlo81
                                        bsc_tlo71 = bsc_tlo82
                                        bsc_tlo72 = bsc_tlo83
                                        bsc_tlo73 = bsc_tlo84
                                        bsc_tlo74 = bsc_tlo85
                                        bsc_tlo75 = bsc_tlo86
                                        bsc_tlo76 = bsc_tlo87
                                        bsc_tlo77 = bsc_tlo88
                                    End If
                                Next
                            End If
                        End If
                        acRegAppTbl.Dispose()
                        ' Commit is reached only after a complete table has been drawn, or when
                        ' the method letter matched no branch. The table appears in one step. An
                        ' exception anywhere before this line leaves no partial table, because the
                        ' Using block then disposes an uncommitted transaction.
                        acTrans.Commit()
                        acTrans.Dispose()
                    End If
                End Using
            ' A cancelled or failed pick ends the command silently; no transaction has been
            ' started at that point.
            Case PromptStatus.Cancel
            Case PromptStatus.Error
        End Select
    End Sub
End Module
