Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Module Module1
    ''' <summary>
    ''' Builds a schematic from a connected set of fittings. It asks for a reference block, a
    ''' selection of inserts and a base point, then reads each insert's ISSObjekt XData into pool
    ''' arrays. Starting from the reference, it places blocks depth by depth, matching each
    ''' candidate by plan direction and rotation. Every placed block gets a symbol definition,
    ''' created on first use, which is inserted through insert_shema_objekt at a point derived from
    ''' its parent's schematic point. All database work runs in one transaction that is committed at
    ''' the end.
    ''' </summary>
    Public Sub Prastara_shema()
        ' The fifteen scratch strings map one to one to XData positions 1 to 15 in the reading
        ' loop below. Cenx to Cgr take positions 1 to 6, Cobj position 7, Ctip position 12 and
        ' Cnap1 to Cnap3 positions 13 to 15. For a block written by Rt, Cenx receives
        ' "kInsR;kInsLM", Cobj "DN " plus the size pair, and Ctip "ISSOrt_". The brackets around
        ' Cobj only escape the name and do not change it.
        Dim Cenx, Cdn, Ctde, Cpr, Cs, Cgr, [Cobj], Cnp, Crf, Cmark, Csifon, Ctip, Cnap1, Cnap2, Cnap3 As String
        ' These hold the XData fields of the block currently being read. They are reset to "0"
        ' before each block, so a block whose XData has fewer entries gets "0" for the rest.
        Cenx = "0" : Cdn = "0" : Ctde = "0" : Cpr = "0" : Cs = "0" : Cgr = "0" : [Cobj] = "0" : Cnp = "0" : Crf = "0" : Cmark = "0" : Csifon = "0" : Ctip = "0" : Cnap1 = "0" : Cnap2 = "0" : Cnap3 = "0"
        ' Prompts, the selection and the transaction all go through this document's editor and
        ' database. Symbol blocks are therefore created in the drawing that is active when the
        ' command starts.
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The leading vbLf starts the prompt on a fresh command-line row. The point prompt further
        ' down does the same.
        Dim pPrEntOpts As New PromptEntityOptions(vbLf & "Oznacite referentni objekat:")
        Dim ed As Editor = doc.Editor
        ' The reject message has to be set before AddAllowedClass; the AutoCAD API throws if a
        ' class is allowed first.
        pPrEntOpts.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        ' True asks for an exact class match, so only plain BlockReference objects are accepted
        ' and derived types are rejected.
        pPrEntOpts.AddAllowedClass(GetType(BlockReference), True)
        ' Prompt_rez is declared as Object, so Status and ObjectId are resolved by late binding at
        ' run time. This requires Option Strict to be off.
        Dim Prompt_rez As Object = ed.GetEntity(pPrEntOpts)
        ' Only OK goes on. Cancel and Error fall into the empty ElseIf branches at the end, so the
        ' command ends with no message and no change to the drawing.
        Dim rStat As Object = Prompt_rez.status
        If rStat = PromptStatus.OK Then
            Dim rot As Double
            ' The transaction is started before the picked entity is opened, because
            ' ObjectId.GetObject works through the database's top transaction.
            Using Tr As Transaction = db.TransactionManager.StartTransaction()
                ' The picked entity is only read. Its Id identifies the reference inside the
                ' selection set, and its rotation and position become row 0 of the placed arrays.
                Dim ent As Entity = Prompt_rez.objectid.getobject(OpenMode.ForRead)
                ' AddAllowedClass with an exact match already limits the pick to BlockReference,
                ' so this test holds for every OK result. If it did not, nothing would be drawn
                ' and the empty transaction would still be committed.
                If TypeOf (ent) Is BlockReference Then
                    Dim Blokrererenca2 As BlockReference = ent
                    rot = Blokrererenca2.Rotation
                    ' Dim sda(0) gives a one-element array, which is enough for the single
                    ' start-code condition.
                    Dim sda(0) As TypedValue
                    ' DXF start code "INSERT" limits the selection to block insertions.
                    sda.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
                    ' The editor applies the filter while the user selects, so objects of other
                    ' kinds never reach the set.
                    Dim filter As New SelectionFilter(sda)
                    ' The reference block is located inside this selection by comparing ObjectIds.
                    ' If the user leaves it out of the selection, row 0 stays empty and no block
                    ' is ever matched, so nothing is drawn.
                    Dim sset_result As PromptSelectionResult = doc.Editor.GetSelection(filter)
                    ' A cancelled or empty selection skips the whole schematic. The transaction is
                    ' still committed, but it holds no changes.
                    If sset_result.Status = PromptStatus.OK Then
                        ' The prompt text given to the constructor is replaced by the Message
                        ' assignment below, so only that text is shown.
                        Dim Extpoint As PromptPointOptions = New PromptPointOptions("")
                        Extpoint.Message = vbLf & "Oznacite baznu tocku generiranja sheme: "
                        Dim Pr_TOK As PromptPointResult
                        ' Pr_TOK is read after the prompt whatever its status. The status is
                        ' checked only after the point has been copied into TOK.
                        Pr_TOK = doc.Editor.GetPoint(Extpoint)
                        Dim PT_Tok As Point3d = Pr_TOK.Value
                        ' Z is dropped so the schematic is built in the XY plane whatever the
                        ' elevation of the picked point.
                        Dim TOK As Point3d = New Point3d(PT_Tok.X, PT_Tok.Y, 0)
                        ' Only a cancel ends the command here. The point value is read before this
                        ' test, and on Cancel it is simply not used.
                        If Pr_TOK.Status = PromptStatus.Cancel Then
                            ' Leaving here inside the Using block disposes the transaction without
                            ' a commit. Nothing has been added to the database at this point, so
                            ' no work is lost.
                            Exit Sub
                        End If
                        ' ss.Count sizes every array below. It counts each selected insert, and
                        ' the reference is included only if the user selected it as well.
                        Dim ss As SelectionSet = sset_result.Value
                        Dim selectionIds As New ObjectIdCollection
                        Dim ObjId As ObjectId
                        ' Two layouts are used. The one-dimensional arrays are the pool of not yet
                        ' placed blocks, indexed by selection order i. The two-dimensional arrays
                        ' hold placed blocks. Their first index is depth in the chain, with 0 for
                        ' the reference. Their second index is the same selection index the block
                        ' had in the pool, so a block keeps one column for its whole life and one
                        ' row can hold several siblings. In VB, Dim a(n) gives n + 1 elements, so
                        ' a(ss.Count - 1) has exactly one slot per selected object.
                        Dim ime(ss.Count - 1) As String
                        ' razm keeps the candidate's rotation after Rotacija_kuta. Matching
                        ' compares it with the parent's Rotk and with the direction from the
                        ' parent to the candidate.
                        Dim razm(ss.Count - 1) As Double
                        ' Poz_x and Poz_y hold the candidate's plan insertion point, X and Y only.
                        ' They feed both the direction and the distance to each possible parent.
                        Dim Poz_x(ss.Count - 1) As Double
                        Dim Poz_y(ss.Count - 1) As Double
                        Dim Udaljenost(ss.Count) As Double
                        ' Dn1 to Dn6 keep the raw "a;b" texts from XData positions 1 to 6, and
                        ' they are parsed with CDbl only after a block has been placed. For a
                        ' block from Rt, Dn1 is "kInsR;kInsLM" and Dn2 to Dn6 are "0;0".
                        Dim Dn1(ss.Count) As String
                        Dim Dn2(ss.Count) As String
                        Dim Dn3(ss.Count) As String
                        Dim Dn4(ss.Count) As String
                        Dim Dn5(ss.Count) As String
                        Dim Dn6(ss.Count) As String
                        ' Oznaka takes XData position 7. For a block from Rt this is "DN "
                        ' followed by the size pair, for example "DN 100/70" for an As reducer
                        ' "110/75".
                        Dim Oznaka(ss.Count) As String
                        Dim Opis(ss.Count) As String
                        Dim Grad(ss.Count) As String
                        Dim Zone(ss.Count) As String
                        Dim Prirubnica(ss.Count) As String
                        ' object_type takes XData position 12, the type code that selects both the
                        ' matching rule and the symbol drawn. After the Like step, Rt's "ISSOrt_"
                        ' becomes "ISSOrt_REAL".
                        Dim object_type(ss.Count) As String
                        ' Not1 to Not3 take positions 13 to 15. Not3 feeds zbrajanje_dn1_1 or
                        ' zbrajanje3_dn1_1 in the distance-based links, and Not2 and Not3 are
                        ' passed again to insert_shema_objekt. For a block from Rt, Not2 and Not3
                        ' both hold "IssObjekt".
                        Dim Not1(ss.Count) As String
                        Dim Not2(ss.Count) As String
                        Dim Not3(ss.Count) As String
                        ' The Oz arrays hold placed data. Poz_x_2/Poz_y_2 keep the real plan
                        ' position used for matching. Poz_x_k/Poz_y_k hold the point where the
                        ' symbol goes in the schematic, and Razmk holds the plan distance to the
                        ' parent.
                        Dim imeOz(ss.Count - 1, ss.Count - 1) As String
                        ' Rotk(q, l) is the placed block's rotation after Rotacija_kuta. It is
                        ' compared with each candidate's razm, and for bends it also chooses which
                        ' of the eight angle-specific symbols is drawn.
                        Dim Rotk(ss.Count - 1, ss.Count - 1) As Double
                        ' Poz_x_2 and Poz_y_2 keep real plan coordinates, never schematic ones. A
                        ' child's direction and distance are therefore always measured in the real
                        ' layout, whatever shifts the schematic points receive.
                        Dim Poz_x_2(ss.Count - 1, ss.Count - 1) As Double
                        Dim Poz_y_2(ss.Count - 1, ss.Count - 1) As Double
                        ' Razmk, Poz_x_k and Poz_y_k are one larger in each dimension than imeOz,
                        ' but only indices up to ss.Count - 1 are written, since placed blocks use
                        ' the same row and column range.
                        Dim Razmk(ss.Count, ss.Count) As Double
                        Dim Poz_x_k(ss.Count, ss.Count) As Double
                        Dim Poz_y_k(ss.Count, ss.Count) As Double
                        Dim Dn1Oz(ss.Count, ss.Count) As String
                        Dim Dn2Oz(ss.Count, ss.Count) As String
                        Dim Dn3Oz(ss.Count, ss.Count) As String
                        Dim Dn4Oz(ss.Count, ss.Count) As String
                        Dim Dn5Oz(ss.Count, ss.Count) As String
                        Dim Dn6Oz(ss.Count, ss.Count) As String
                        Dim OznakaOz(ss.Count, ss.Count) As String
                        Dim OpisOz(ss.Count, ss.Count) As String
                        Dim GradOz(ss.Count, ss.Count) As String
                        Dim ZoneOz(ss.Count, ss.Count) As String
                        Dim PrirubnicaOz(ss.Count, ss.Count) As String
                        Dim object_typeOz(ss.Count, ss.Count) As String
                        Dim Not1Oz(ss.Count, ss.Count) As String
                        Dim Not2Oz(ss.Count, ss.Count) As String
                        Dim Not3Oz(ss.Count, ss.Count) As String
                        ' i is the column while reading, and w counts the TypedValues within one
                        ' block's XData.
                        Dim i, w As Integer
                        ' Column numbering starts at 0, so the first selected insert owns column 0
                        ' in the pool and in every row of the placed arrays.
                        i = 0
                        ' Column order is the order of the selection set. It decides which parent
                        ' claims a block that could connect to several, because a claimed block
                        ' leaves the pool at once.
                        selectionIds = New ObjectIdCollection(ss.GetObjectIds)
                        ' Each selected object is opened for read in the same transaction as the
                        ' reference, and nothing is modified while reading.
                        For Each ObjId In selectionIds
                            ' GetObject gives back an Entity. The BlockReference check below
                            ' decides whether XData is read from it.
                            Dim ent1 As Entity = Tr.GetObject(ObjId, OpenMode.ForRead)

                            ' The INSERT filter admits only block inserts, so this test passes for
                            ' each object. Column i therefore equals the object's position in
                            ' selectionIds.
                            If TypeOf (ent1) Is BlockReference Then
                                Dim Blockreferenca As BlockReference = ent1
                                ' w restarts at 0 for each block, so position 0 is again the
                                ' application name and is skipped.
                                w = 0
                                ' Without this reset, a block with shorter XData would inherit the
                                ' later fields of the block read before it.
                                Cenx = "0" : Cdn = "0" : Ctde = "0" : Cpr = "0" : Cs = "0" : Cgr = "0" : [Cobj] = "0" : Cnp = "0" : Crf = "0" : Cmark = "0" : Csifon = "0" : Ctip = "0" : Cnap1 = "0" : Cnap2 = "0" : Cnap3 = "0"
                                ' The first TypedValue returned for an application is the
                                ' registered application name, so w = 0 is skipped and the fields
                                ' start at w = 1. Entries after the fifteenth are ignored.
                                ' GetXDataForApplication gives Nothing for a block without
                                ' ISSObjekt data, and For Each over Nothing throws. Every selected
                                ' block must therefore carry this XData.
                                For Each tv As TypedValue In Blockreferenca.GetXDataForApplication("ISSObjekt")
                                    ' Position 1 is the first "a;b" pair. For a block from Rt it
                                    ' is kInsR and kInsLM joined by ';'.
                                    If w = 1 Then Cenx = tv.Value.ToString
                                    ' Positions 2 to 6 are the other five "a;b" pairs, later
                                    ' parsed as Dn2 to Dn6.
                                    If w = 2 Then Cdn = tv.Value.ToString
                                    If w = 3 Then Ctde = tv.Value.ToString
                                    If w = 4 Then Cpr = tv.Value.ToString
                                    If w = 5 Then Cs = tv.Value.ToString
                                    If w = 6 Then Cgr = tv.Value.ToString
                                    ' Position 7 is the text that later yields rez_oznaka for the
                                    ' bend, reducer, rev and pipe symbols.
                                    If w = 7 Then [Cobj] = tv.Value.ToString
                                    If w = 8 Then Cnp = tv.Value.ToString
                                    If w = 9 Then Crf = tv.Value.ToString
                                    If w = 10 Then Cmark = tv.Value.ToString
                                    If w = 11 Then Csifon = tv.Value.ToString
                                    ' Position 12 is the type code. Every rule and symbol branch
                                    ' below compares against it after the "REAL" suffix has been
                                    ' added.
                                    If w = 12 Then Ctip = tv.Value.ToString
                                    If w = 13 Then Cnap1 = tv.Value.ToString
                                    If w = 14 Then Cnap2 = tv.Value.ToString
                                    If w = 15 Then Cnap3 = tv.Value.ToString
                                    ' Fields are assigned by position alone, never by DXF code, so
                                    ' reordering the TypedValues when writing XData would move
                                    ' every field.
                                    w = w + 1
                                Next
                                ' The fittings write their type code without the "REAL" the
                                ' comparisons below use ("ISSOe90_" for "ISSOe90_REAL").
                                If Ctip Like "ISSO*_" Then Ctip = Ctip & "REAL"

                                ' The reference block starts row 0 at its own column i and is
                                ' anchored at the picked point with zero distance. Its pool slot
                                ' is blanked so it can never be matched as a child.
                                If Blokrererenca2.Id = Blockreferenca.Id Then
                                    ' The Id text is what marks this cell as occupied, and it
                                    ' makes the reference the sole parent at depth 0.
                                    imeOz(0, i) = Blokrererenca2.Id.ToString
                                    ' Rotations go through Rotacija_kuta on both sides, here for
                                    ' the reference and for pool blocks in the Else branch. This
                                    ' matters because the matching below compares them with exact
                                    ' equality.
                                    Rotk(0, i) = Rotacija_kuta(Blokrererenca2.Rotation)
                                    ' Coordinate(0) and Coordinate(1) are X and Y of the insertion
                                    ' point. Z is not kept, so elevation plays no part in
                                    ' matching.
                                    Poz_x_2(0, i) = Blokrererenca2.Position.Coordinate(0)
                                    Poz_y_2(0, i) = Blokrererenca2.Position.Coordinate(1)
                                    ' The reference has no parent, so its plan distance is 0 and
                                    ' its schematic point is exactly the picked point.
                                    Razmk(0, i) = 0
                                    ' TOK is the picked base point with Z dropped. Every later
                                    ' schematic point is reached from it by chains of PolarPoint
                                    ' steps.
                                    Poz_x_k(0, i) = TOK.X
                                    Poz_y_k(0, i) = TOK.Y
                                    Dn1Oz(0, i) = Cenx
                                    Dn2Oz(0, i) = Cdn
                                    Dn3Oz(0, i) = Ctde
                                    Dn4Oz(0, i) = Cpr
                                    Dn5Oz(0, i) = Cs
                                    Dn6Oz(0, i) = Cgr
                                    OznakaOz(0, i) = [Cobj]
                                    OpisOz(0, i) = Cnp
                                    GradOz(0, i) = Crf
                                    ZoneOz(0, i) = Cmark
                                    PrirubnicaOz(0, i) = Csifon
                                    object_typeOz(0, i) = Ctip
                                    Not1Oz(0, i) = Cnap1
                                    Not2Oz(0, i) = Cnap2
                                    Not3Oz(0, i) = Cnap3
                                    Dn2Oz(0, i) = Cdn

                                    ime(i) = ""
                                    razm(i) = 0
                                    Poz_x(i) = 0
                                    Poz_y(i) = 0
                                    Dn1(i) = ""
                                    Dn2(i) = ""
                                    Dn3(i) = ""
                                    Dn4(i) = ""
                                    Dn5(i) = ""
                                    Dn6(i) = ""
                                    Oznaka(i) = ""
                                    Opis(i) = ""
                                    Grad(i) = ""
                                    Zone(i) = ""
                                    Prirubnica(i) = ""
                                    object_type(i) = ""
                                    Not1(i) = ""
                                    Not2(i) = ""
                                    Not3(i) = ""
                                Else
                                    ' The pool slot keeps the block's Id text, rotation, plan
                                    ' position and all fifteen XData texts until a parent claims
                                    ' it.
                                    ime(i) = Blockreferenca.Id.ToString
                                    razm(i) = Rotacija_kuta(Blockreferenca.Rotation)
                                    ' Only X and Y are stored, so two blocks at the same plan
                                    ' point but different elevations count as coincident in the
                                    ' 1.5-unit tests.
                                    Poz_x(i) = Blockreferenca.Position.Coordinate(0)
                                    Poz_y(i) = Blockreferenca.Position.Coordinate(1)
                                    Dn1(i) = Cenx
                                    Dn2(i) = Cdn
                                    Dn3(i) = Ctde
                                    Dn4(i) = Cpr
                                    Dn5(i) = Cs
                                    Dn6(i) = Cgr
                                    Oznaka(i) = [Cobj]
                                    Opis(i) = Cnp
                                    Grad(i) = Crf
                                    Zone(i) = Cmark
                                    Prirubnica(i) = Csifon
                                    ' object_type(i) is Ctip after the Like step, so it already
                                    ' carries the "REAL" suffix that the rules compare against.
                                    object_type(i) = Ctip
                                    Not1(i) = Cnap1
                                    Not2(i) = Cnap2
                                    Not3(i) = Cnap3
                                End If
                                ' i advances only for block references, so it always points at the
                                ' slot the next block will use.
                                i = i + 1
                            End If

                        Next
                        ' The loop order is what traces the chain. q runs over chain depth in the
                        ' outer loop, and a block matched from row q is written into row q + 1.
                        ' That block is then examined as a parent on the next pass of q, so the
                        ' chain is built breadth first. At each depth, every pool block k is tried
                        ' against every placed block l of that row.
                        Dim k, q As Integer
                        ' The For statement below sets k again, so this assignment has no effect
                        ' on the loops.
                        k = 0
                        ' q stops at ss.Count - 1. A block at depth q has q placed ancestors, so
                        ' by the last q every selected block would already be placed and the pool
                        ' would be empty. qq = q + 1 therefore never passes the last row of imeOz.
                        For q = 0 To ss.Count - 1
                            ' Each pass over k tries every pool block once against row q. Blocks
                            ' placed during this pass land in row q + 1 and act as parents only on
                            ' the next q.
                            For k = 0 To ss.Count - 1
                                ' An empty name marks a slot already placed, or the reference.
                                If ime(k) <> "" Then
                                    ' l covers every column, because a row's blocks keep their
                                    ' original selection indices and are scattered rather than
                                    ' packed at the front.
                                    For l As Integer = 0 To ss.Count - 1
                                        ' imeOz holds the ObjectId text, so an empty cell means no
                                        ' block sits at this depth and column.
                                        If imeOz(q, l) <> "" Then

                                            ' Xa and Ya are the parent's real plan position from
                                            ' Poz_x_2/Poz_y_2, not its schematic point. Matching
                                            ' therefore works in the real layout.
                                            Dim Xa As Double = Poz_x_2(q, l)
                                            Dim Ya As Double = Poz_y_2(q, l)
                                            Dim PtA As Point2d = New Point2d(Xa, Ya)
                                            ' Xe and Ye are the candidate's plan position. For a
                                            ' slot that has been blanked they are 0, but the
                                            ' ime(k) test above keeps such slots out of this loop.
                                            Dim Xe As Double = Poz_x(k)
                                            Dim Ye As Double = Poz_y(k)
                                            Dim PtE As Point2d = New Point2d(Xe, Ye)
                                            Dim Razmatrani_kut As Double
                                            ' This is the plan direction from the placed block to
                                            ' the candidate, normalized the same way as the
                                            ' rotations. Matching is directional. With the parent
                                            ' at (0, 0) and rotation 0, a candidate at (5, 0) with
                                            ' rotation 0 gives direction 0 and can connect. A
                                            ' candidate at (-5, 0) gives direction 180 degrees,
                                            ' which differs from its rotation 0, so it cannot
                                            ' connect.
                                            Razmatrani_kut = PtA.GetVectorTo(PtE).Angle
                                            ' The direction goes through Rotacija_kuta like
                                            ' razm(k) did. The exact equality below then compares
                                            ' two values produced by the same function, not a raw
                                            ' vector angle against a processed rotation.
                                            Razmatrani_kut = Rotacija_kuta(Razmatrani_kut)
                                            ' Every rule below also requires razm(k) =
                                            ' Razmatrani_kut, so the candidate must point the same
                                            ' way it lies from its parent. The rules differ only
                                            ' in how the parent's rotation may relate to the
                                            ' candidate's. Angles are radians: 0.78539816 is 45
                                            ' degrees and 1.57079633 is 90, the same values that
                                            ' map to "45" and "90" further down. All comparisons
                                            ' are exact equality on doubles, so both sides must
                                            ' come out of Rotacija_kuta as identical values.
                                            Dim logicki As Boolean = False
                                            ' Straight-through types and the pipe connect only to
                                            ' a candidate with the same rotation as themselves.
                                            If (object_typeOz(q, l) = "ISSOrc1_REAL" Or object_typeOz(q, l) = "ISSOrt_REAL" Or object_typeOz(q, l) = "ISSOrg_REAL" Or object_typeOz(q, l) = "ISSOrev_REAL" Or object_typeOz(q, l) = "ISSOred_REAL" Or object_typeOz(q, l) = "ISSOsif1_REAL" Or object_typeOz(q, l) = "ISScijev_") Then
                                                ' Example: a parent ISSOrt with Rotk 1.57079633 and
                                                ' a candidate lying straight above it in plan with
                                                ' the same rotation. If Rotacija_kuta turns the
                                                ' upward direction into the same 1.57079633, both
                                                ' tests hold and logicki becomes True.
                                                If ((Rotk(q, l) = razm(k)) And razm(k) = Razmatrani_kut) Then
                                                    logicki = True
                                                End If
                                            End If
                                            ' Each type check below is a separate If rather than
                                            ' ElseIf. A parent type can match only one of them, so
                                            ' at most one rule sets logicki for this parent and
                                            ' candidate.
                                            If ((object_typeOz(q, l) = "ISSOb45_REAL")) Then
                                                ' ISSOb45 links a candidate with the same rotation,
                                                ' or one whose rotation plus 45 degrees equals the
                                                ' parent's, i.e. the candidate turned 45 degrees
                                                ' clockwise. Rotacija_kuta of that sum must come out
                                                ' exactly equal to the parent's stored rotation.
                                                If ((Rotk(q, l) = razm(k)) And razm(k) = Razmatrani_kut) Or (Rotk(q, l) = Rotacija_kuta(razm(k) + 0.78539816)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If

                                            End If
                                            If ((object_typeOz(q, l) = "ISSOb451_REAL")) Then
                                                ' ISSOb451 mirrors ISSOb45. The allowed turn is 45
                                                ' degrees counterclockwise, where the candidate's
                                                ' rotation minus 45 degrees equals the parent's.
                                                If ((Rotk(q, l) = razm(k)) And razm(k) = Razmatrani_kut) Or (Rotk(q, l) = Rotacija_kuta(razm(k) - 0.78539816)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOdb45_REAL")) Then
                                                ' ISSOdb45 accepts a straight continuation or a
                                                ' 45-degree turn either way.
                                                If ((Rotk(q, l) = razm(k)) And razm(k) = Razmatrani_kut) Or (Rotk(q, l) = Rotacija_kuta(razm(k) - 0.78539816) And razm(k) = Razmatrani_kut) Or (Rotk(q, l) = Rotacija_kuta(razm(k) + 0.78539816)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOdb90_REAL")) Then
                                                ' ISSOdb90 accepts a straight continuation or a
                                                ' 90-degree turn either way.
                                                If ((Rotk(q, l) = razm(k)) And razm(k) = Razmatrani_kut) Or (Rotk(q, l) = Rotacija_kuta(razm(k) - 1.57079633)) And razm(k) = Razmatrani_kut Or (Rotk(q, l) = Rotacija_kuta(razm(k) + 1.57079633)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOb90_REAL")) Then
                                                ' ISSOb90 accepts a straight continuation, or the
                                                ' candidate turned 90 degrees clockwise.
                                                If ((Rotk(q, l) = razm(k)) And razm(k) = Razmatrani_kut) Or (Rotk(q, l) = Rotacija_kuta(razm(k) + 1.57079633)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOb901_REAL")) Then
                                                ' ISSOb901 accepts a straight continuation, or the
                                                ' candidate turned 90 degrees counterclockwise.
                                                If ((Rotk(q, l) = razm(k)) And razm(k) = Razmatrani_kut) Or (Rotk(q, l) = Rotacija_kuta(razm(k) - 1.57079633) And razm(k) = Razmatrani_kut) Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOsif3_REAL")) Then

                                                ' ISSOsif3 has no straight case; only a 90-degree
                                                ' clockwise turn links.
                                                If (Rotk(q, l) = Rotacija_kuta(razm(k) + 1.57079633)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOsif2_REAL")) Then

                                                ' ISSOsif2 links only a 90-degree counterclockwise
                                                ' turn.
                                                If (Rotk(q, l) = Rotacija_kuta(razm(k) - 1.57079633)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOsif4_REAL")) Then

                                                ' ISSOsif4 links a 90-degree turn either way, never
                                                ' a straight continuation.
                                                If (Rotk(q, l) = Rotacija_kuta(razm(k) - 1.57079633) And razm(k) = Razmatrani_kut) Or (Rotk(q, l) = Rotacija_kuta(razm(k) + 1.57079633)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOe45_REAL")) Then

                                                ' ISSOe45 links only the 45-degree clockwise turn.
                                                ' Unlike ISSOb45, a straight continuation does not
                                                ' link.
                                                If (Rotk(q, l) = Rotacija_kuta(razm(k) + 0.78539816)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOe451_REAL")) Then

                                                ' ISSOe451 links only the 45-degree counterclockwise
                                                ' turn.
                                                If (Rotk(q, l) = Rotacija_kuta(razm(k) - 0.78539816)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOe90_REAL")) Then

                                                ' ISSOe90 links only the 90-degree clockwise turn.
                                                If (Rotk(q, l) = Rotacija_kuta(razm(k) + 1.57079633)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            If ((object_typeOz(q, l) = "ISSOe901_REAL")) Then
                                                ' ISSOe901 links only the 90-degree counterclockwise
                                                ' turn.
                                                If (Rotk(q, l) = Rotacija_kuta(razm(k) - 1.57079633)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                            End If
                                            ' ISSOb902 links a straight continuation like the
                                            ' straight types. It also links an ISSOrc1 candidate
                                            ' close to it in plan, whatever the rotations, and
                                            ' that case moves the parent's schematic point along
                                            ' Y.
                                            If (object_typeOz(q, l) = "ISSOb902_REAL") Then
                                                ' This is the straight case of ISSOb902 and uses the
                                                ' same test as the straight-through types.
                                                If (Rotk(q, l) = razm(k)) And razm(k) = Razmatrani_kut Then
                                                    logicki = True
                                                End If
                                                ' This second test runs even when the straight case
                                                ' has already matched. logicki only ever goes from
                                                ' False to True, and the Y shift below is then
                                                ' applied as well.
                                                If object_type(k) = "ISSOrc1_REAL" Then
                                                    Dim X_dubina, Y_dubina As Double
                                                    ' X_dubina and Y_dubina are squared differences, and
                                                    ' their sum under the square root is the plan
                                                    ' distance between the two insertion points.
                                                    X_dubina = (Xa - Xe) ^ 2
                                                    Y_dubina = (Ya - Ye) ^ 2
                                                    ' 1.5 drawing units is the plan distance under which
                                                    ' two insertion points count as the same spot.
                                                    ' Direction and rotation are not checked on this
                                                    ' path.
                                                    If Math.Sqrt(X_dubina + Y_dubina) < 1.5 Then
                                                        ' Both Dn1 texts must hold at least two numbers
                                                        ' separated by ';', and the candidate's first two
                                                        ' are used as a difference.
                                                        Dim Rdnkooz As String() = Dn1Oz(q, l).Split(";"c)
                                                        Dim Indxkoo As String() = Dn1(k).Split(";"c)
                                                        Dim Dnz, Dni As Double
                                                        ' Dnz comes from the parent's Not3 and Dni from the
                                                        ' candidate's Not3. Both are added to the shift
                                                        ' after the Dn1 terms.
                                                        Dnz = zbrajanje_dn1_1(Not3Oz(q, l))
                                                        Dni = zbrajanje_dn1_1(Not3(k))
                                                        ' The shift is written into the parent's cell, not
                                                        ' the candidate's. It therefore also moves the start
                                                        ' point for any later child of the same parent, and
                                                        ' only the stored point changes; nothing already
                                                        ' inserted is moved. Worked example: candidate Dn1
                                                        ' "30;10", parent Dn1 "25;5" and both
                                                        ' zbrajanje_dn1_1 results 0 raise the parent's
                                                        ' schematic Y by 30 - 10 + 25 = 45.
                                                        Poz_y_k(q, l) = Poz_y_k(q, l) + CDbl(Indxkoo(0)) - CDbl(Indxkoo(1)) + CDbl(Rdnkooz(0)) + Dnz + Dni
                                                        logicki = True
                                                    End If
                                                End If
                                            End If
                                            ' ISSOdiz never links by direction. It links only
                                            ' through the plan-distance case, to an ISSOrc1 or
                                            ' ISSOrt candidate within 1.5 units.
                                            If (object_typeOz(q, l) = "ISSOdiz_REAL") Then
                                                ' A candidate of any other type never links to an
                                                ' ISSOdiz parent, because there is no direction rule
                                                ' for it.
                                                If object_type(k) = "ISSOrc1_REAL" Then
                                                    Dim X_dubina, Y_dubina As Double
                                                    X_dubina = (Xa - Xe) ^ 2
                                                    Y_dubina = (Ya - Ye) ^ 2
                                                    ' 1.5 is the same plan tolerance as in the ISSOb902
                                                    ' case. Rotation and direction are not checked here
                                                    ' either.
                                                    If Math.Sqrt(X_dubina + Y_dubina) < 1.5 Then
                                                        Dim Rdnkooz As String() = Dn1Oz(q, l).Split(";"c)
                                                        Dim Indxkoo As String() = Dn1(k).Split(";"c)
                                                        Dim Dnz, Dni As Double
                                                        Dnz = zbrajanje_dn1_1(Not3Oz(q, l))
                                                        Dni = zbrajanje_dn1_1(Not3(k))
                                                        ' This is the same shift formula as for ISSOb902, so
                                                        ' the parent's schematic Y grows by the candidate's
                                                        ' Dn1 difference plus the parent's first Dn1 value
                                                        ' and the two Not3 terms.
                                                        Poz_y_k(q, l) = Poz_y_k(q, l) + CDbl(Indxkoo(0)) - CDbl(Indxkoo(1)) + CDbl(Rdnkooz(0)) + Dnz + Dni
                                                        logicki = True
                                                    End If

                                                End If

                                                ' object_type(k) cannot equal both codes, so at most
                                                ' one of these two shifts is applied for a given
                                                ' parent and candidate.
                                                If object_type(k) = "ISSOrt_REAL" Then
                                                    Dim X_dubina, Y_dubina As Double
                                                    X_dubina = (Xa - Xe) ^ 2
                                                    Y_dubina = (Ya - Ye) ^ 2
                                                    If Math.Sqrt(X_dubina + Y_dubina) < 1.5 Then
                                                        Dim Rdnkooz As String() = Dn1Oz(q, l).Split(";"c)
                                                        Dim Indxkoo As String() = Dn1(k).Split(";"c)
                                                        Dim Dnz, Dni As Double
                                                        Dnz = zbrajanje_dn1_1(Not3Oz(q, l))
                                                        ' For an ISSOrt candidate, the candidate's term
                                                        ' comes from zbrajanje3_dn1_1 instead of
                                                        ' zbrajanje_dn1_1.
                                                        Dni = zbrajanje3_dn1_1(Not3(k))
                                                        ' The formula matches the ISSOrc1 branch apart from
                                                        ' Dni. For a candidate from Rt, Indxkoo(0) -
                                                        ' Indxkoo(1) is kInsR - kInsLM.
                                                        Poz_y_k(q, l) = Poz_y_k(q, l) + CDbl(Indxkoo(0)) - CDbl(Indxkoo(1)) + CDbl(Rdnkooz(0)) + Dnz + Dni
                                                        logicki = True
                                                    End If

                                                End If

                                            End If

                                            ' To place a matched block, copy its pool data to row
                                            ' q + 1 in its own column and compute its schematic
                                            ' point. Then blank its pool slot. logicki may have
                                            ' been set by more than one rule above, but the block
                                            ' is still placed once.
                                            If logicki = True Then

                                                ' qq is the next depth. The placed block's data goes
                                                ' into row qq while the parent stays in row q.
                                                Dim qq As Integer
                                                qq = q + 1
                                                Dim X_dubina, Y_dubina, udaljenostUPlanu As Double
                                                X_dubina = (Xa - Xe) ^ 2
                                                Y_dubina = (Ya - Ye) ^ 2
                                                ' udaljenostUPlanu is the real plan distance
                                                ' between parent and child. The schematic keeps
                                                ' this distance but takes its direction from
                                                ' Pr_kuta_shema, not from the real layout.
                                                udaljenostUPlanu = Math.Sqrt(X_dubina + Y_dubina)
                                                ' Column k is the candidate's own selection index,
                                                ' so a block's data is always stored in the same
                                                ' column as in the pool.
                                                imeOz(qq, k) = ime(k)
                                                ' razm(k) has already been through Rotacija_kuta, so
                                                ' Rotk keeps the same value that was matched and can
                                                ' be compared again when this block becomes a
                                                ' parent.
                                                Rotk(qq, k) = razm(k)
                                                Poz_x_2(qq, k) = Poz_x(k)
                                                Poz_y_2(qq, k) = Poz_y(k)
                                                Razmk(qq, k) = udaljenostUPlanu
                                                ' All fifteen XData texts are copied before the pool
                                                ' slot is blanked, since the symbol and the insert
                                                ' call below read only the Oz copies.
                                                Dn1Oz(qq, k) = Dn1(k)
                                                Dn2Oz(qq, k) = Dn2(k)
                                                Dn3Oz(qq, k) = Dn3(k)
                                                Dn4Oz(qq, k) = Dn4(k)
                                                Dn5Oz(qq, k) = Dn5(k)
                                                Dn6Oz(qq, k) = Dn6(k)
                                                OznakaOz(qq, k) = Oznaka(k)
                                                OpisOz(qq, k) = Opis(k)
                                                GradOz(qq, k) = Grad(k)
                                                ZoneOz(qq, k) = Zone(k)
                                                PrirubnicaOz(qq, k) = Prirubnica(k)
                                                object_typeOz(qq, k) = object_type(k)
                                                Not1Oz(qq, k) = Not1(k)
                                                Not2Oz(qq, k) = Not2(k)
                                                Not3Oz(qq, k) = Not3(k)
                                                ' The child starts at the parent's schematic point
                                                ' and moves Razmk in the direction Pr_kuta_shema
                                                ' gives for its rotation, with PolarPoint taking
                                                ' base, angle and distance. Example: a parent at
                                                ' (100, 50), a distance of 2.5 and a schematic angle
                                                ' of 0 put the child at (102.5, 50).
                                                Dim Pt_poc As Point3d = New Point3d(Poz_x_k(q, l), Poz_y_k(q, l), 0)
                                                ' The angle comes from the child's own rotation, not
                                                ' from the parent's. A turn at a fitting shows up in
                                                ' the schematic at the child's step.
                                                Dim kut_sheme As Double = Pr_kuta_shema(Rotk(qq, k))
                                                ' Example: a parent at (100, 50), Razmk 5 and a
                                                ' schematic angle of 1.57079633 put the child at
                                                ' about (100, 55).
                                                Dim Pt_ins As Point3d = PolarPoint(Pt_poc, kut_sheme, Razmk(qq, k))
                                                ' These become the base point for this block's own
                                                ' children on the next depth pass.
                                                Poz_x_k(qq, k) = Pt_ins.X
                                                Poz_y_k(qq, k) = Pt_ins.Y
                                                ' Blanking the pool slot keeps each block placed
                                                ' only once. Without it the same block would be
                                                ' matched again from every later parent and every
                                                ' later depth. Because of this, the first parent in
                                                ' scan order that accepts a block claims it.
                                                ime(k) = ""
                                                ' Zeroing the rotation and position as well as the
                                                ' name keeps the slot from resembling real data if
                                                ' it is read again.
                                                razm(k) = 0
                                                Poz_x(k) = 0
                                                Poz_y(k) = 0
                                                Udaljenost(k) = 0
                                                Dn1(k) = ""
                                                Dn2(k) = ""
                                                Dn3(k) = ""
                                                Dn4(k) = ""
                                                Dn5(k) = ""
                                                Dn6(k) = ""
                                                Oznaka(k) = ""
                                                Opis(k) = ""
                                                Grad(k) = ""
                                                Zone(k) = ""
                                                Prirubnica(k) = ""
                                                object_type(k) = ""
                                                Not1(k) = ""
                                                Not2(k) = ""
                                                Not3(k) = ""

                                                ' All six Dn fields of every placed block are parsed
                                                ' here, whatever its type. Each must hold at least
                                                ' two numbers separated by ';', or the index 1
                                                ' access throws. CDbl reads them with the current
                                                ' culture's decimal separator, so the stored numbers
                                                ' must match that culture.
                                                Dim Dnpomoc1 As String() = Dn1Oz(qq, k).Split(";"c)
                                                Dim Dnpomoc2 As String() = Dn2Oz(qq, k).Split(";"c)
                                                Dim Dnpomoc3 As String() = Dn3Oz(qq, k).Split(";"c)
                                                Dim Dnpomoc4 As String() = Dn4Oz(qq, k).Split(";"c)
                                                Dim Dnpomoc5 As String() = Dn5Oz(qq, k).Split(";"c)
                                                Dim Dnpomoc6 As String() = Dn6Oz(qq, k).Split(";"c)

                                                ' Example: Dn1 "20;5" gives Dn1_1 20 and Dn1_2 5.
                                                ' For a block from Rt, Dn2 to Dn6 are "0;0", so the
                                                ' legs that use them collapse to the origin with
                                                ' zero-radius caps.
                                                Dim Dn1_1 As Double = CDbl(Dnpomoc1(0))
                                                Dim Dn1_2 As Double = CDbl(Dnpomoc1(1))
                                                Dim Dn2_1 As Double = CDbl(Dnpomoc2(0))
                                                Dim Dn2_2 As Double = CDbl(Dnpomoc2(1))
                                                Dim Dn3_1 As Double = CDbl(Dnpomoc3(0))
                                                Dim Dn3_2 As Double = CDbl(Dnpomoc3(1))
                                                Dim Dn4_1 As Double = CDbl(Dnpomoc4(0))
                                                Dim Dn4_2 As Double = CDbl(Dnpomoc4(1))
                                                Dim Dn5_1 As Double = CDbl(Dnpomoc5(0))
                                                Dim Dn5_2 As Double = CDbl(Dnpomoc5(1))
                                                Dim Dn6_1 As Double = CDbl(Dnpomoc6(0))
                                                Dim Dn6_2 As Double = CDbl(Dnpomoc6(1))
                                                ' rez_oznaka becomes part of the symbol block name.
                                                ' "n" stays for the types in neither list below:
                                                ' ISSOrc1, ISSOrt, ISSOdiz and the siphons.
                                                Dim rez_oznaka As String = "n"
                                                ' rez_razm is assigned further down, after the bend
                                                ' branches, and only the ISSOdiz, ISSOrc1, ISSOb902
                                                ' and ISSOrt names use it.
                                                Dim rez_razm As String
                                                Dim razmatrani_kut2 As Double
                                                ' These are declared Object, so they hold the boxed
                                                ' strings from the ToString calls further down.
                                                Dim minut, sekunda As Object
                                                Dim datum As String
                                                Dim dan, Mjesec, Godina As Object
                                                If object_typeOz(qq, k) = "ISSOb45_REAL" Or object_typeOz(qq, k) = "ISSOb451_REAL" Or object_typeOz(qq, k) = "ISSOb90_REAL" Or object_typeOz(qq, k) = "ISSOb901_REAL" Or object_typeOz(qq, k) = "ISSOb902_REAL" Or object_typeOz(qq, k) = "ISSOdb45_REAL" Or object_typeOz(qq, k) = "ISSOdb90_REAL" Or object_typeOz(qq, k) = "ISSOred_REAL" Then
                                                    ' The designation must contain at least one '/'. The
                                                    ' first two parts are joined and the first three
                                                    ' characters dropped. Example: "XYZ12/34" gives
                                                    ' "XYZ1234" and then "1234". Text after a second '/'
                                                    ' does not reach the name.
                                                    Dim Dnpomoc7 As String() = OznakaOz(qq, k).Split("/"c)
                                                    ' Both parts are joined without a separator, so "DN
                                                    ' 100" and "70" become "DN 10070". Index 1 requires
                                                    ' at least one '/'.
                                                    Dim Dnpomoc8 As String = Dnpomoc7(0) & Dnpomoc7(1)
                                                    ' Mid is 1-based, so starting at 4 drops the first
                                                    ' three characters. "DN 10070" becomes "10070" and
                                                    ' the symbol name ends in "_10070".
                                                    rez_oznaka = Mid(Dnpomoc8, 4, Len(Dnpomoc8) - 3)
                                                End If
                                                If object_typeOz(qq, k) = "ISSOe45_REAL" Or object_typeOz(qq, k) = "ISSOe451_REAL" Or object_typeOz(qq, k) = "ISSOe90_REAL" Or object_typeOz(qq, k) = "ISSOe901_REAL" Or object_typeOz(qq, k) = "ISSOrev_REAL" Or object_typeOz(qq, k) = "ISScijev_" Then
                                                    ' This is the same three-character trim without the
                                                    ' split: "XYZ50" gives "50". The text needs at least
                                                    ' three characters, because Mid throws on a negative
                                                    ' length.
                                                    rez_oznaka = Mid(OznakaOz(qq, k), 4, Len(OznakaOz(qq, k)) - 3)
                                                End If

                                                ' Bend symbols have their direction drawn into the
                                                ' geometry and are inserted with rotation 0. Each
                                                ' type and designation therefore gets its own block
                                                ' for each of the eight angles, named with the angle
                                                ' in degrees, e.g. "sISSOb90_REAL45_1234".
                                                If (object_typeOz(qq, k) = "ISSOb45_REAL") Or (object_typeOz(qq, k) = "ISSOb451_REAL") Or (object_typeOz(qq, k) = "ISSOe45_REAL") Or (object_typeOz(qq, k) = "ISSOe451_REAL") Or (object_typeOz(qq, k) = "ISSOe90_REAL") Or (object_typeOz(qq, k) = "ISSOe901_REAL") Or (object_typeOz(qq, k) = "ISSOb90_REAL") Or (object_typeOz(qq, k) = "ISSOb901_REAL") Or (object_typeOz(qq, k) = "ISSOdb45_REAL") Or (object_typeOz(qq, k) = "ISSOdb90_REAL") Then
                                                    ' The comparison is exact. A rotation that is none
                                                    ' of the eight stored values gets no bend symbol,
                                                    ' but the block is still placed in the chain and its
                                                    ' schematic point still serves its children.
                                                    If Rotk(qq, k) = 0 Then
                                                        ' PtOrig is the symbol's base point. Every leg
                                                        ' starts here, so it lands on Pt_ins when inserted.
                                                        Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                        ' The block table is opened for read here. Has only
                                                        ' needs read access, and UpgradeOpen is called just
                                                        ' before a record is added.
                                                        Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                        ' A symbol name is defined once and then reused. Its
                                                        ' geometry comes from the Dn values of the first
                                                        ' fitting that needed the name. Later fittings with
                                                        ' the same type, angle and designation reuse that
                                                        ' drawing even if their own Dn values differ.
                                                        If Block2_Table.Has("s" & object_typeOz(qq, k) & "0_" & rez_oznaka) = False Then
                                                            'Kreiranje novog bloka
                                                            Block2_Table.UpgradeOpen()
                                                            ' The block table was opened for read and is
                                                            ' upgraded only when a record actually has to be
                                                            ' added.
                                                            Dim btr268_ As New BlockTableRecord()
                                                            ' Example: type "ISSOb90_REAL", angle 0 and
                                                            ' rez_oznaka "10070" give the name
                                                            ' "sISSOb90_REAL0_10070".
                                                            btr268_.Name = "s" & object_typeOz(qq, k) & "0_" & rez_oznaka
                                                            ' Layout of every bend block. The Dn1 leg is a bare
                                                            ' line from the origin. Each of Dn2 to Dn6 is a line
                                                            ' from the origin out to distance Dn_1 - Dn_2,
                                                            ' capped by a half circle of radius Dn_2 centred at
                                                            ' Dn_1 in the same direction. The arc runs
                                                            ' counterclockwise from leg angle + 90 degrees to
                                                            ' leg angle - 90 degrees, so it is the half facing
                                                            ' the origin and touches the line end. Example: a
                                                            ' leg at 0 with Dn4 "20;5" gives a line to (15, 0)
                                                            ' and an arc centred at (20, 0) with radius 5,
                                                            ' passing through (15, 0).
                                                            Dim pointSw0 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn1_1 - Dn1_2)
                                                            ' The Dn2 leg is at -150 degrees, which is 210.
                                                            ' pointSw1 is the arc centre at the full Dn2_1, and
                                                            ' pointSw2, Dn2_2 nearer the origin, is where the
                                                            ' line ends.
                                                            Dim pointSw1 As Point3d = PolarPoint(PtOrig, -2.61799388, Dn2_1)
                                                            Dim pointSw2 As Point3d = PolarPoint(PtOrig, -2.61799388, Dn2_1 - Dn2_2)
                                                            ' The arc runs from -60 to -240 degrees, that is
                                                            ' from leg + 90 to leg - 90, so it forms the half
                                                            ' circle facing the origin.
                                                            Dim acArc1 As New Arc(pointSw1, Dn2_2, -1.0471975500000001, -4.1887902100000005)
                                                            ' SetDatabaseDefaults resets the colour along with
                                                            ' other properties, so ColorIndex has to be set
                                                            ' after it, as it is throughout.
                                                            acArc1.SetDatabaseDefaults(db)
                                                            acArc1.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc1)
                                                            ' The Dn3 leg is at -75 degrees, which is 285, the
                                                            ' next place in the leg cycle.
                                                            Dim pointSw3 As Point3d = PolarPoint(PtOrig, -1.30899694, Dn3_1)
                                                            Dim pointSw4 As Point3d = PolarPoint(PtOrig, -1.30899694, Dn3_1 - Dn3_2)
                                                            ' The arc runs from 15 to -165 degrees, the leg
                                                            ' angle plus and minus 90.
                                                            Dim acArc2 As New Arc(pointSw3, Dn3_2, 0.26179938999999997, -2.8797932700000004)
                                                            acArc2.SetDatabaseDefaults(db)
                                                            acArc2.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc2)
                                                            ' The Dn4 leg lies along 0 degrees. This is the leg
                                                            ' used in the worked example above.
                                                            Dim pointSw5 As Point3d = PolarPoint(PtOrig, 0, Dn4_1)
                                                            Dim pointSw6 As Point3d = PolarPoint(PtOrig, 0, Dn4_1 - Dn4_2)
                                                            Dim acArc3 As New Arc(pointSw5, Dn4_2, 1.57079633, -1.57079633)
                                                            acArc3.SetDatabaseDefaults(db)
                                                            acArc3.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc3)
                                                            ' The Dn5 leg is at 15 degrees, with its arc from
                                                            ' 105 to -75.
                                                            Dim pointSw7 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn5_1)
                                                            Dim pointSw8 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn5_1 - Dn5_2)
                                                            Dim acArc4 As New Arc(pointSw7, Dn5_2, 1.832595718, -1.308996942)
                                                            acArc4.SetDatabaseDefaults(db)
                                                            acArc4.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc4)
                                                            ' The Dn6 leg is at 30 degrees, with its arc from
                                                            ' 120 to -60.
                                                            Dim pointSw9 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn6_1)
                                                            Dim pointSw10 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn6_1 - Dn6_2)
                                                            Dim acArc5 As New Arc(pointSw9, Dn6_2, 2.0943951060000003, -1.047197554)
                                                            acArc5.SetDatabaseDefaults(db)
                                                            acArc5.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc5)

                                                            ' The six lines reuse one variable. Each assignment
                                                            ' creates a new Line, and the previous one has
                                                            ' already been appended to the record.
                                                            Dim acLine281 As New Line(PtOrig, pointSw0)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw2)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw4)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw6)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw8)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw10)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            ' The entities were appended while the record was
                                                            ' not yet in the database. Adding the record and
                                                            ' registering it with the transaction brings them in
                                                            ' with it.
                                                            Block2_Table.Add(btr268_)
                                                            Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                            ' The first argument is 0 because the direction is
                                                            ' already drawn into the block.
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        Else
                                                            ' The existing definition is inserted by name and
                                                            ' its geometry is not rebuilt, so the current Dn
                                                            ' values do not change the drawing.
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "0_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        End If

                                                    End If
                                                    ' Each tested value is the radian form of the degree
                                                    ' in the block name, from 0.78539816 for 45 up to
                                                    ' 5.49778714 for 315.
                                                    If Rotk(qq, k) = 0.78539816 Then
                                                        Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                        Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                        If Block2_Table.Has("s" & object_typeOz(qq, k) & "45_" & rez_oznaka) = False Then
                                                            'Kreiranje novog bloka
                                                            Block2_Table.UpgradeOpen()
                                                            Dim btr268_ As New BlockTableRecord()
                                                            btr268_.Name = "s" & object_typeOz(qq, k) & "45_" & rez_oznaka
                                                            ' The eight angle blocks share one cycle of leg
                                                            ' directions: 0, 15, 30, 105, 180, 195, 210 and 285
                                                            ' degrees. Each 45-degree step of rotation moves
                                                            ' every leg, Dn1 included, one place along this
                                                            ' cycle. Here Dn1 sits at 195 and Dn2 to Dn6 at 285,
                                                            ' 0, 15, 30 and 105, one step on from the 0-degree
                                                            ' block.
                                                            Dim pointSw0 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn1_1 - Dn1_2)
                                                            ' In the 45-degree block, Dn2 is at -75 degrees
                                                            ' (285) with its arc from 15 to -165, the layout
                                                            ' that Dn3 had in the 0-degree block.
                                                            Dim pointSw1 As Point3d = PolarPoint(PtOrig, -1.30899694, Dn2_1)
                                                            Dim pointSw2 As Point3d = PolarPoint(PtOrig, -1.30899694, Dn2_1 - Dn2_2)
                                                            Dim acArc1 As New Arc(pointSw1, Dn2_2, 0.26179938999999997, -2.8797932700000004)
                                                            acArc1.SetDatabaseDefaults(db)
                                                            acArc1.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc1)
                                                            ' Dn3 lies along 0 degrees, taking the place Dn4 had
                                                            ' in the 0-degree block.
                                                            Dim pointSw3 As Point3d = PolarPoint(PtOrig, 0, Dn3_1)
                                                            Dim pointSw4 As Point3d = PolarPoint(PtOrig, 0, Dn3_1 - Dn3_2)
                                                            Dim acArc2 As New Arc(pointSw3, Dn3_2, 1.57079633, -1.57079633)
                                                            acArc2.SetDatabaseDefaults(db)
                                                            acArc2.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc2)
                                                            ' Dn4 is at 15 degrees, with the arc from 105 to
                                                            ' -75.
                                                            Dim pointSw5 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn4_1)
                                                            Dim pointSw6 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn4_1 - Dn4_2)
                                                            Dim acArc3 As New Arc(pointSw5, Dn4_2, 1.832595718, -1.308996942)
                                                            acArc3.SetDatabaseDefaults(db)
                                                            acArc3.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc3)
                                                            ' Dn5 is at 30 degrees, with the arc from 120 to
                                                            ' -60.
                                                            Dim pointSw7 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn5_1)
                                                            Dim pointSw8 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn5_1 - Dn5_2)
                                                            Dim acArc4 As New Arc(pointSw7, Dn5_2, 2.0943951060000003, -1.047197554)
                                                            acArc4.SetDatabaseDefaults(db)
                                                            acArc4.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc4)
                                                            ' Dn6 is at 105 degrees, the cycle's step after 30.
                                                            ' Its arc runs from 195 to 15 degrees.
                                                            Dim pointSw9 As Point3d = PolarPoint(PtOrig, 1.8325957160000002, Dn6_1)
                                                            Dim pointSw10 As Point3d = PolarPoint(PtOrig, 1.8325957160000002, Dn6_1 - Dn6_2)
                                                            Dim acArc5 As New Arc(pointSw9, Dn6_2, 3.4033920460000004, 0.2617993860000001)
                                                            acArc5.SetDatabaseDefaults(db)
                                                            acArc5.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc5)

                                                            Dim acLine281 As New Line(PtOrig, pointSw0)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw2)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw4)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw6)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw8)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw10)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)

                                                            Block2_Table.Add(btr268_)
                                                            Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                            ' The new record's name is passed, so the call
                                                            ' inserts the definition that has just been added in
                                                            ' this transaction.
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        Else
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "45_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        End If

                                                    End If
                                                    ' This branch covers a stored rotation of exactly
                                                    ' 1.57079633 and writes "90" into the symbol name.
                                                    If Rotk(qq, k) = 1.57079633 Then
                                                        Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                        Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                        If Block2_Table.Has("s" & object_typeOz(qq, k) & "90_" & rez_oznaka) = False Then
                                                            'Kreiranje novog bloka
                                                            Block2_Table.UpgradeOpen()
                                                            Dim btr268_ As New BlockTableRecord()
                                                            btr268_.Name = "s" & object_typeOz(qq, k) & "90_" & rez_oznaka
                                                            ' In the 90-degree block, Dn1 points along 210
                                                            ' degrees.
                                                            Dim pointSw0 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn1_1 - Dn1_2)
                                                            ' Dn2 lies along 0 degrees, with the arc from 90 to
                                                            ' -90.
                                                            Dim pointSw1 As Point3d = PolarPoint(PtOrig, 0, Dn2_1)
                                                            Dim pointSw2 As Point3d = PolarPoint(PtOrig, 0, Dn2_1 - Dn2_2)
                                                            Dim acArc1 As New Arc(pointSw1, Dn2_2, 1.57079633, -1.57079633)
                                                            acArc1.SetDatabaseDefaults(db)
                                                            acArc1.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc1)
                                                            ' Dn3 is at 15 degrees, with its arc from 105 to
                                                            ' -75.
                                                            Dim pointSw3 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn3_1)
                                                            Dim pointSw4 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn3_1 - Dn3_2)
                                                            Dim acArc2 As New Arc(pointSw3, Dn3_2, 1.832595718, -1.308996942)
                                                            acArc2.SetDatabaseDefaults(db)
                                                            acArc2.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc2)
                                                            ' Dn4 is at 30 degrees.
                                                            Dim pointSw5 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn4_1)
                                                            Dim pointSw6 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn4_1 - Dn4_2)
                                                            Dim acArc3 As New Arc(pointSw5, Dn4_2, 2.0943951060000003, -1.047197554)
                                                            acArc3.SetDatabaseDefaults(db)
                                                            acArc3.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc3)
                                                            ' Dn5 is at 105 degrees, with its arc from 195 to
                                                            ' 15.
                                                            Dim pointSw7 As Point3d = PolarPoint(PtOrig, 1.8325957160000002, Dn5_1)
                                                            Dim pointSw8 As Point3d = PolarPoint(PtOrig, 1.8325957160000002, Dn5_1 - Dn5_2)
                                                            Dim acArc4 As New Arc(pointSw7, Dn5_2, 3.4033920460000004, 0.2617993860000001)
                                                            acArc4.SetDatabaseDefaults(db)
                                                            acArc4.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc4)
                                                            ' Dn6 points along 180 degrees, with its arc from
                                                            ' 270 to 90, the half facing the origin.
                                                            Dim pointSw9 As Point3d = PolarPoint(PtOrig, 3.1415926560000003, Dn6_1)
                                                            Dim pointSw10 As Point3d = PolarPoint(PtOrig, 3.1415926560000003, Dn6_1 - Dn6_2)
                                                            Dim acArc5 As New Arc(pointSw9, Dn6_2, 4.712388986000001, 1.5707963260000002)
                                                            acArc5.SetDatabaseDefaults(db)
                                                            acArc5.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc5)

                                                            Dim acLine281 As New Line(PtOrig, pointSw0)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw2)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw4)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw6)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw8)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw10)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)

                                                            Block2_Table.Add(btr268_)
                                                            Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        Else
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "90_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        End If

                                                    End If
                                                    ' This branch covers a stored rotation of exactly
                                                    ' 2.35619449 and writes "135" into the symbol name.
                                                    If Rotk(qq, k) = 2.35619449 Then
                                                        Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                        Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                        If Block2_Table.Has("s" & object_typeOz(qq, k) & "135_" & rez_oznaka) = False Then
                                                            'Kreiranje novog bloka
                                                            Block2_Table.UpgradeOpen()
                                                            Dim btr268_ As New BlockTableRecord()
                                                            btr268_.Name = "s" & object_typeOz(qq, k) & "135_" & rez_oznaka
                                                            ' In the 135-degree block, Dn1 points along 285
                                                            ' degrees.
                                                            Dim pointSw0 As Point3d = PolarPoint(PtOrig, 4.974188366, Dn1_1)
                                                            ' Dn2 is at 15 degrees, one cycle step on from its
                                                            ' place in the 90-degree block.
                                                            Dim pointSw1 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn2_1)
                                                            Dim pointSw2 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn2_1 - Dn2_2)
                                                            Dim acArc1 As New Arc(pointSw1, Dn2_2, 1.832595718, -1.308996942)
                                                            acArc1.SetDatabaseDefaults(db)
                                                            acArc1.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc1)
                                                            ' Dn3 is at 30 degrees.
                                                            Dim pointSw3 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn3_1)
                                                            Dim pointSw4 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn3_1 - Dn3_2)
                                                            Dim acArc2 As New Arc(pointSw3, Dn3_2, 2.0943951060000003, -1.047197554)
                                                            acArc2.SetDatabaseDefaults(db)
                                                            acArc2.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc2)
                                                            ' Dn4 is at 105 degrees, with its arc from 195 to
                                                            ' 15.
                                                            Dim pointSw5 As Point3d = PolarPoint(PtOrig, 1.8325957160000002, Dn4_1)
                                                            Dim pointSw6 As Point3d = PolarPoint(PtOrig, 1.8325957160000002, Dn4_1 - Dn4_2)
                                                            Dim acArc3 As New Arc(pointSw5, Dn4_2, 3.4033920460000004, 0.2617993860000001)
                                                            acArc3.SetDatabaseDefaults(db)
                                                            acArc3.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc3)
                                                            ' Dn5 points along 180 degrees.
                                                            Dim pointSw7 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn5_1)
                                                            Dim pointSw8 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn5_1 - Dn5_2)
                                                            Dim acArc4 As New Arc(pointSw7, Dn5_2, 4.71238898, 1.5707963200000001)
                                                            acArc4.SetDatabaseDefaults(db)
                                                            acArc4.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc4)
                                                            ' Dn6 is at 195 degrees, with its arc from 285 to
                                                            ' 105.
                                                            Dim pointSw9 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn6_1)
                                                            Dim pointSw10 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn6_1 - Dn6_2)
                                                            Dim acArc5 As New Arc(pointSw9, Dn6_2, 4.974188368, 1.8325957080000002)
                                                            acArc5.SetDatabaseDefaults(db)
                                                            acArc5.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc5)

                                                            Dim acLine281 As New Line(PtOrig, pointSw0)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw2)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw4)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw6)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw8)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw10)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)

                                                            Block2_Table.Add(btr268_)
                                                            Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        Else
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "135_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        End If

                                                    End If
                                                    ' This branch covers a stored rotation of exactly
                                                    ' 3.14159265 and writes "180" into the symbol name.
                                                    If Rotk(qq, k) = 3.14159265 Then
                                                        Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                        Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                        If Block2_Table.Has("s" & object_typeOz(qq, k) & "180_" & rez_oznaka) = False Then
                                                            'Kreiranje novog bloka
                                                            Block2_Table.UpgradeOpen()
                                                            Dim btr268_ As New BlockTableRecord()
                                                            btr268_.Name = "s" & object_typeOz(qq, k) & "180_" & rez_oznaka
                                                            ' In the 180-degree block, Dn1 points along 0
                                                            ' degrees, opposite to its direction in the 0-degree
                                                            ' block.
                                                            Dim pointSw0 As Point3d = PolarPoint(PtOrig, 0, Dn1_1 - Dn1_2)
                                                            ' Dn2 is at 30 degrees. These constants only place
                                                            ' geometry and are never compared, so their shorter
                                                            ' digits do not affect matching.
                                                            Dim pointSw1 As Point3d = PolarPoint(PtOrig, 0.52359877, Dn2_1)
                                                            Dim pointSw2 As Point3d = PolarPoint(PtOrig, 0.52359877, Dn2_1 - Dn2_2)
                                                            Dim acArc1 As New Arc(pointSw1, Dn2_2, 2.0943951, -1.04719756)
                                                            acArc1.SetDatabaseDefaults(db)
                                                            acArc1.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc1)
                                                            ' Dn3 is at 105 degrees.
                                                            Dim pointSw3 As Point3d = PolarPoint(PtOrig, 1.83259571, Dn3_1)
                                                            Dim pointSw4 As Point3d = PolarPoint(PtOrig, 1.83259571, Dn3_1 - Dn3_2)
                                                            Dim acArc2 As New Arc(pointSw3, Dn3_2, 3.40339204, 0.26179938)
                                                            acArc2.SetDatabaseDefaults(db)
                                                            acArc2.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc2)
                                                            ' Dn4 points along 180 degrees.
                                                            Dim pointSw5 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn4_1)
                                                            Dim pointSw6 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn4_1 - Dn4_2)
                                                            Dim acArc3 As New Arc(pointSw5, Dn4_2, 4.71238898, 1.5707963200000001)
                                                            acArc3.SetDatabaseDefaults(db)
                                                            acArc3.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc3)
                                                            ' Dn5 is at 195 degrees.
                                                            Dim pointSw7 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn5_1)
                                                            Dim pointSw8 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn5_1 - Dn5_2)
                                                            Dim acArc4 As New Arc(pointSw7, Dn5_2, 4.974188368, 1.8325957080000002)
                                                            acArc4.SetDatabaseDefaults(db)
                                                            acArc4.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc4)
                                                            ' Dn6 is at 210 degrees, with its arc from 300 to
                                                            ' 120.
                                                            Dim pointSw9 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn6_1)
                                                            Dim pointSw10 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn6_1 - Dn6_2)
                                                            Dim acArc5 As New Arc(pointSw9, Dn6_2, 5.235987756, 2.0943950960000004)
                                                            acArc5.SetDatabaseDefaults(db)
                                                            acArc5.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc5)

                                                            Dim acLine281 As New Line(PtOrig, pointSw0)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw2)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw4)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw6)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw8)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw10)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)

                                                            Block2_Table.Add(btr268_)
                                                            Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        Else
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "180_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        End If

                                                    End If
                                                    ' This branch covers a stored rotation of exactly
                                                    ' 3.92699082 and writes "225" into the symbol name.
                                                    If Rotk(qq, k) = 3.92699082 Then
                                                        Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                        Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                        If Block2_Table.Has("s" & object_typeOz(qq, k) & "225_" & rez_oznaka) = False Then
                                                            'Kreiranje novog bloka
                                                            Block2_Table.UpgradeOpen()
                                                            Dim btr268_ As New BlockTableRecord()
                                                            btr268_.Name = "s" & object_typeOz(qq, k) & "225_" & rez_oznaka
                                                            ' In the 225-degree block, Dn1 points along 15
                                                            ' degrees.
                                                            Dim pointSw0 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn1_1 - Dn1_2)
                                                            ' Dn2 is at 105 degrees.
                                                            Dim pointSw1 As Point3d = PolarPoint(PtOrig, 1.83259571, Dn2_1)
                                                            Dim pointSw2 As Point3d = PolarPoint(PtOrig, 1.83259571, Dn2_1 - Dn2_2)
                                                            Dim acArc1 As New Arc(pointSw1, Dn2_2, 3.40339204, 0.26179938)
                                                            acArc1.SetDatabaseDefaults(db)
                                                            acArc1.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc1)
                                                            ' Dn3 points along 180 degrees.
                                                            Dim pointSw3 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn3_1)
                                                            Dim pointSw4 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn3_1 - Dn3_2)
                                                            Dim acArc2 As New Arc(pointSw3, Dn3_2, 4.71238898, 1.5707963200000001)
                                                            acArc2.SetDatabaseDefaults(db)
                                                            acArc2.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc2)
                                                            ' Dn4 is at 195 degrees.
                                                            Dim pointSw5 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn4_1)
                                                            Dim pointSw6 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn4_1 - Dn4_2)
                                                            Dim acArc3 As New Arc(pointSw5, Dn4_2, 4.974188368, 1.8325957080000002)
                                                            acArc3.SetDatabaseDefaults(db)
                                                            acArc3.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc3)
                                                            ' Dn5 is at 210 degrees.
                                                            Dim pointSw7 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn5_1)
                                                            Dim pointSw8 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn5_1 - Dn5_2)
                                                            Dim acArc4 As New Arc(pointSw7, Dn5_2, 5.235987756, 2.0943950960000004)
                                                            acArc4.SetDatabaseDefaults(db)
                                                            acArc4.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc4)
                                                            ' Dn6 is at 285 degrees. Its arc starts at
                                                            ' 6.544984696 radians, which is 375 degrees, the
                                                            ' same direction as 15, and ends at 195.
                                                            Dim pointSw9 As Point3d = PolarPoint(PtOrig, 4.974188366, Dn6_1)
                                                            Dim pointSw10 As Point3d = PolarPoint(PtOrig, 4.974188366, Dn6_1 - Dn6_2)
                                                            Dim acArc5 As New Arc(pointSw9, Dn6_2, 6.544984696, 3.4033920359999996)
                                                            acArc5.SetDatabaseDefaults(db)
                                                            acArc5.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc5)

                                                            Dim acLine281 As New Line(PtOrig, pointSw0)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw2)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw4)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw6)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw8)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw10)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)

                                                            Block2_Table.Add(btr268_)
                                                            Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        Else
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "225_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        End If

                                                    End If
                                                    ' This branch covers a stored rotation of exactly
                                                    ' 4.71238898 and writes "270" into the symbol name.
                                                    If Rotk(qq, k) = 4.71238898 Then
                                                        Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                        Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                        If Block2_Table.Has("s" & object_typeOz(qq, k) & "270_" & rez_oznaka) = False Then
                                                            'Kreiranje novog bloka
                                                            Block2_Table.UpgradeOpen()
                                                            Dim btr268_ As New BlockTableRecord()
                                                            btr268_.Name = "s" & object_typeOz(qq, k) & "270_" & rez_oznaka
                                                            ' In the 270-degree block, Dn1 points along 30
                                                            ' degrees.
                                                            Dim pointSw0 As Point3d = PolarPoint(PtOrig, 0.523598776, Dn1_1 - Dn1_2)
                                                            ' Dn2 points along 180 degrees.
                                                            Dim pointSw1 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn2_1)
                                                            Dim pointSw2 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn2_1 - Dn2_2)
                                                            Dim acArc1 As New Arc(pointSw1, Dn2_2, 4.71238898, 1.5707963200000001)
                                                            acArc1.SetDatabaseDefaults(db)
                                                            acArc1.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc1)
                                                            ' Dn3 is at 195 degrees.
                                                            Dim pointSw3 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn3_1)
                                                            Dim pointSw4 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn3_1 - Dn3_2)
                                                            Dim acArc2 As New Arc(pointSw3, Dn3_2, 4.974188368, 1.8325957080000002)
                                                            acArc2.SetDatabaseDefaults(db)
                                                            acArc2.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc2)
                                                            ' Dn4 is at 210 degrees.
                                                            Dim pointSw5 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn4_1)
                                                            Dim pointSw6 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn4_1 - Dn4_2)
                                                            Dim acArc3 As New Arc(pointSw5, Dn4_2, 5.235987756, 2.0943950960000004)
                                                            acArc3.SetDatabaseDefaults(db)
                                                            acArc3.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc3)
                                                            ' Dn5 is at 285 degrees.
                                                            Dim pointSw7 As Point3d = PolarPoint(PtOrig, 4.974188366, Dn5_1)
                                                            Dim pointSw8 As Point3d = PolarPoint(PtOrig, 4.974188366, Dn5_1 - Dn5_2)
                                                            Dim acArc4 As New Arc(pointSw7, Dn5_2, 6.544984696, 3.4033920359999996)
                                                            acArc4.SetDatabaseDefaults(db)
                                                            acArc4.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc4)
                                                            ' Dn6 lies along 0 degrees, which closes the cycle
                                                            ' back to the 0-degree block's Dn4 direction.
                                                            Dim pointSw9 As Point3d = PolarPoint(PtOrig, 0, Dn6_1)
                                                            Dim pointSw10 As Point3d = PolarPoint(PtOrig, 0, Dn6_1 - Dn6_2)
                                                            Dim acArc5 As New Arc(pointSw9, Dn6_2, 1.57079633, -1.57079633)
                                                            acArc5.SetDatabaseDefaults(db)
                                                            acArc5.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc5)

                                                            Dim acLine281 As New Line(PtOrig, pointSw0)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw2)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw4)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw6)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw8)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw10)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)

                                                            Block2_Table.Add(btr268_)
                                                            Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        Else
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "270_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        End If

                                                    End If
                                                    ' This branch covers a stored rotation of exactly
                                                    ' 5.49778714 and writes "315" into the symbol name.
                                                    ' One more 45-degree step would return to the
                                                    ' 0-degree layout.
                                                    If Rotk(qq, k) = 5.49778714 Then
                                                        Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                        Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                        If Block2_Table.Has("s" & object_typeOz(qq, k) & "315_" & rez_oznaka) = False Then
                                                            'Kreiranje novog bloka
                                                            Block2_Table.UpgradeOpen()
                                                            Dim btr268_ As New BlockTableRecord()
                                                            btr268_.Name = "s" & object_typeOz(qq, k) & "315_" & rez_oznaka
                                                            ' In the 315-degree block, Dn1 points along 105
                                                            ' degrees.
                                                            Dim pointSw0 As Point3d = PolarPoint(PtOrig, 1.8325957160000002, Dn1_1 - Dn1_2)
                                                            ' Dn2 is at 195 degrees.
                                                            Dim pointSw1 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn2_1)
                                                            Dim pointSw2 As Point3d = PolarPoint(PtOrig, 3.4033920380000002, Dn2_1 - Dn2_2)
                                                            Dim acArc1 As New Arc(pointSw1, Dn2_2, 4.974188368, 1.8325957080000002)
                                                            acArc1.SetDatabaseDefaults(db)
                                                            acArc1.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc1)
                                                            ' Dn3 is at 210 degrees.
                                                            Dim pointSw3 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn3_1)
                                                            Dim pointSw4 As Point3d = PolarPoint(PtOrig, 3.6651914260000003, Dn3_1 - Dn3_2)
                                                            Dim acArc2 As New Arc(pointSw3, Dn3_2, 5.235987756, 2.0943950960000004)
                                                            acArc2.SetDatabaseDefaults(db)
                                                            acArc2.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc2)
                                                            ' Dn4 is at 285 degrees.
                                                            Dim pointSw5 As Point3d = PolarPoint(PtOrig, 4.974188366, Dn4_1)
                                                            Dim pointSw6 As Point3d = PolarPoint(PtOrig, 4.974188366, Dn4_1 - Dn4_2)
                                                            Dim acArc3 As New Arc(pointSw5, Dn4_2, 6.544984696, 3.4033920359999996)
                                                            acArc3.SetDatabaseDefaults(db)
                                                            acArc3.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc3)
                                                            ' Dn5 lies along 0 degrees.
                                                            Dim pointSw7 As Point3d = PolarPoint(PtOrig, 0, Dn5_1)
                                                            Dim pointSw8 As Point3d = PolarPoint(PtOrig, 0, Dn5_1 - Dn5_2)
                                                            Dim acArc4 As New Arc(pointSw7, Dn5_2, 1.57079633, -1.57079633)
                                                            acArc4.SetDatabaseDefaults(db)
                                                            acArc4.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc4)
                                                            ' Dn6 is at 15 degrees, with its arc from 105 to
                                                            ' -75.
                                                            Dim pointSw9 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn6_1)
                                                            Dim pointSw10 As Point3d = PolarPoint(PtOrig, 0.261799388, Dn6_1 - Dn6_2)
                                                            Dim acArc5 As New Arc(pointSw9, Dn6_2, 1.832595718, -1.308996942)
                                                            acArc5.SetDatabaseDefaults(db)
                                                            acArc5.ColorIndex = 50
                                                            btr268_.AppendEntity(acArc5)

                                                            Dim acLine281 As New Line(PtOrig, pointSw0)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw2)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw4)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw6)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw8)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)
                                                            acLine281 = New Line(PtOrig, pointSw10)
                                                            acLine281.SetDatabaseDefaults(db)
                                                            acLine281.ColorIndex = 50
                                                            btr268_.AppendEntity(acLine281)

                                                            Block2_Table.Add(btr268_)
                                                            Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        Else
                                                            insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "315_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                        End If

                                                    End If
                                                End If
                                                ' This degree text goes into symbol names for the
                                                ' angle-dependent types below. A rotation outside
                                                ' the eight values leaves "0".
                                                rez_razm = "0"
                                                ' These use the same eight constants as the bend
                                                ' branches above, so a rotation yields "45" here
                                                ' exactly when it produced the 45-degree bend symbol
                                                ' there.
                                                If Rotk(qq, k) = 0 Then
                                                    rez_razm = "0"
                                                End If
                                                If Rotk(qq, k) = 0.78539816 Then
                                                    rez_razm = "45"
                                                End If
                                                If Rotk(qq, k) = 1.57079633 Then
                                                    rez_razm = "90"
                                                End If
                                                If Rotk(qq, k) = 2.35619449 Then
                                                    rez_razm = "135"
                                                End If
                                                If Rotk(qq, k) = 3.14159265 Then
                                                    rez_razm = "180"
                                                End If
                                                If Rotk(qq, k) = 3.92699082 Then
                                                    rez_razm = "225"
                                                End If
                                                If Rotk(qq, k) = 4.71238898 Then
                                                    rez_razm = "270"
                                                End If
                                                If Rotk(qq, k) = 5.49778714 Then
                                                    rez_razm = "315"
                                                End If
                                                ' This is the schematic direction of the block. It
                                                ' serves as insertion rotation for the siphon,
                                                ' ISSOred, ISSOrev and pipe symbols, and as a leg
                                                ' direction drawn into the ISSOdiz, ISSOrc1,
                                                ' ISSOb902 and ISSOrt blocks.
                                                razmatrani_kut2 = Pr_kuta_shema(Rotk(qq, k))
                                                ' The siphon drawing depends neither on Dn values
                                                ' nor on angle. One block serves all siphon types
                                                ' and is turned at insertion.
                                                If (object_typeOz(qq, k) = "ISSOsif_REAL") Or (object_typeOz(qq, k) = "ISSOsif1_REAL") Or (object_typeOz(qq, k) = "ISSOsif2_REAL") Or (object_typeOz(qq, k) = "ISSOsif3_REAL") Or (object_typeOz(qq, k) = "ISSOsif4_REAL") Then
                                                    ' Every siphon type shares one symbol, so none of
                                                    ' the Dn or designation texts influences what is
                                                    ' drawn.
                                                    Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                    Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                    ' The name "sISSsifon" is fixed. Once it exists, all
                                                    ' later siphons in any run use that definition.
                                                    If Block2_Table.Has("sISSsifon") = False Then
                                                        'Kreiranje novog bloka
                                                        Block2_Table.UpgradeOpen()
                                                        Dim btr268_ As New BlockTableRecord()
                                                        btr268_.Name = "sISSsifon"
                                                        Dim acCirc As New Circle
                                                        acCirc.SetDatabaseDefaults(db)
                                                        acCirc.Center = PtOrig
                                                        ' The radius is a fixed 4 drawing units, so the
                                                        ' siphon symbol keeps the same size whatever the
                                                        ' pipe size.
                                                        acCirc.Radius = 4
                                                        acCirc.ColorIndex = 50
                                                        btr268_.AppendEntity(acCirc)
                                                        ' This draws a square of side 22 centred on the
                                                        ' origin around the radius 4 circle, with corners
                                                        ' (11, 11), (-11, 11), (-11, -11) and (11, -11). The
                                                        ' point at (11, 0) is only a step to reach the first
                                                        ' corner.
                                                        Dim pointSIfon2ABase2 As Point3d = PolarPoint(PtOrig, 0, 11)
                                                        ' The corner at (11, 11) is reached from (11, 0) by
                                                        ' a step of 11 at 90 degrees.
                                                        Dim pointSIfon2ABase3 As Point3d = PolarPoint(pointSIfon2ABase2, 1.57079633, 11)
                                                        ' Going 22 along 180 degrees gives the corner (-11,
                                                        ' 11).
                                                        Dim pointSIfon2ABase4 As Point3d = PolarPoint(pointSIfon2ABase3, 3.14159265, 22)
                                                        ' Going 22 along 270 degrees gives the corner (-11,
                                                        ' -11).
                                                        Dim pointSIfon2ABase5 As Point3d = PolarPoint(pointSIfon2ABase4, 4.71238898, 22)
                                                        ' Going 22 along 0 degrees gives the corner (11,
                                                        ' -11).
                                                        Dim pointSIfon2ABase6 As Point3d = PolarPoint(pointSIfon2ABase5, 0, 22)
                                                        ' The four lines run corner to corner in turn. The
                                                        ' last one closes back to (11, 11).
                                                        Dim acLine_sifon As New Line(pointSIfon2ABase3, pointSIfon2ABase4)
                                                        acLine_sifon.SetDatabaseDefaults(db)
                                                        acLine_sifon.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine_sifon)
                                                        acLine_sifon = New Line(pointSIfon2ABase4, pointSIfon2ABase5)
                                                        acLine_sifon.SetDatabaseDefaults(db)
                                                        acLine_sifon.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine_sifon)
                                                        acLine_sifon = New Line(pointSIfon2ABase5, pointSIfon2ABase6)
                                                        acLine_sifon.SetDatabaseDefaults(db)
                                                        acLine_sifon.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine_sifon)
                                                        acLine_sifon = New Line(pointSIfon2ABase6, pointSIfon2ABase3)
                                                        acLine_sifon.SetDatabaseDefaults(db)
                                                        acLine_sifon.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine_sifon)

                                                        Block2_Table.Add(btr268_)
                                                        Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                        ' The siphon is inserted turned by razmatrani_kut2,
                                                        ' since its drawing has no direction of its own.
                                                        insert_shema_objekt(razmatrani_kut2, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    Else
                                                        'Insert bloka
                                                        insert_shema_objekt(razmatrani_kut2, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "sISSsifon", Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))

                                                    End If

                                                End If
                                                ' ISSOred also appears in the first rez_oznaka list,
                                                ' so its name carries the shortened designation, for
                                                ' example "sISSOred_REAL_10070".
                                                If object_typeOz(qq, k) = "ISSOred_REAL" Then
                                                    Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                    Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                    ' There is no angle in the name because the symbol
                                                    ' is drawn along 0 degrees and turned by
                                                    ' razmatrani_kut2 at insertion.
                                                    If Block2_Table.Has("s" & object_typeOz(qq, k) & "_" & rez_oznaka) = False Then
                                                        'Kreiranje novog bloka
                                                        Block2_Table.UpgradeOpen()
                                                        Dim btr268_ As New BlockTableRecord()
                                                        btr268_.Name = "s" & object_typeOz(qq, k) & "_" & rez_oznaka
                                                        ' Reducer outline: two lines from (-(Dn1_1 - Dn1_2),
                                                        ' +Dn1_2) and (-(Dn1_1 - Dn1_2), -Dn1_2) converge on
                                                        ' the tip at (Dn4_1 - Dn4_2, 0), which the Dn4 half
                                                        ' circle touches. It is drawn along 0 degrees and
                                                        ' turned by the insertion rotation.
                                                        Dim pointSw269ABase1 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn1_1 - Dn1_2)
                                                        Dim pointSw269ABase4 As Point3d = PolarPoint(PtOrig, 0, Dn4_1)
                                                        Dim pointSw269ABase5 As Point3d = PolarPoint(PtOrig, 0, Dn4_1 - Dn4_2)
                                                        Dim acArc287 As New Arc(pointSw269ABase4, Dn4_2, 1.57079633, -1.57079633)
                                                        acArc287.SetDatabaseDefaults(db)
                                                        acArc287.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc287)
                                                        ' The two side points sit Dn1_2 above and below the
                                                        ' back point. Example: with Dn1 "20;5" and Dn4 "8;3"
                                                        ' they are (-15, 5) and (-15, -5), the tip is (5,
                                                        ' 0), and the arc is centred at (8, 0) with radius
                                                        ' 3.
                                                        Dim pointSw269ABase2 As Point3d = PolarPoint(pointSw269ABase1, 1.57079633, Dn1_2)
                                                        Dim pointSw269ABase6 As Point3d = PolarPoint(pointSw269ABase1, -1.57079633, Dn1_2)
                                                        Dim acLine287 As New Line(pointSw269ABase2, pointSw269ABase5)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)
                                                        acLine287 = New Line(pointSw269ABase6, pointSw269ABase5)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)

                                                        Block2_Table.Add(btr268_)
                                                        Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                        insert_shema_objekt(razmatrani_kut2, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))

                                                    Else
                                                        'Insert bloka
                                                        insert_shema_objekt(razmatrani_kut2, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    End If
                                                End If
                                                ' ISSOrev takes rez_oznaka from the second list, the
                                                ' plain three-character trim.
                                                If object_typeOz(qq, k) = "ISSOrev_REAL" Then
                                                    Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                    Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                    If Block2_Table.Has("s" & object_typeOz(qq, k) & "_" & rez_oznaka) = False Then
                                                        'Kreiranje novog bloka
                                                        Block2_Table.UpgradeOpen()
                                                        Dim btr268_ As New BlockTableRecord()
                                                        btr268_.Name = "s" & object_typeOz(qq, k) & "_" & rez_oznaka
                                                        ' This uses the same back point and Dn4 tip as the
                                                        ' reducer, joined by a single line, plus a circle of
                                                        ' radius Dn1_2 at the insertion point. It is drawn
                                                        ' along 0 degrees and turned at insertion.
                                                        Dim pointSw269ABase1 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn1_1 - Dn1_2)
                                                        Dim pointSw269ABase4 As Point3d = PolarPoint(PtOrig, 0, Dn4_1)
                                                        Dim pointSw269ABase5 As Point3d = PolarPoint(PtOrig, 0, Dn4_1 - Dn4_2)
                                                        Dim acArc287 As New Arc(pointSw269ABase4, Dn4_2, 1.57079633, -1.57079633)
                                                        acArc287.SetDatabaseDefaults(db)
                                                        acArc287.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc287)
                                                        ' One line joins the back point to the tip. Unlike
                                                        ' the reducer, there are no sides at plus and minus
                                                        ' Dn1_2.
                                                        Dim acLine287 As New Line(pointSw269ABase1, pointSw269ABase5)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)
                                                        ' The circle radius is Dn1_2, so with Dn1 "20;5" a
                                                        ' circle of radius 5 is drawn around the insertion
                                                        ' point.
                                                        Dim acCirc As New Circle
                                                        acCirc.SetDatabaseDefaults(db)
                                                        acCirc.Center = PtOrig
                                                        acCirc.Radius = Dn1_2
                                                        acCirc.ColorIndex = 50
                                                        btr268_.AppendEntity(acCirc)

                                                        Block2_Table.Add(btr268_)
                                                        Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                        insert_shema_objekt(razmatrani_kut2, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))

                                                    Else
                                                        'Insert bloka
                                                        insert_shema_objekt(razmatrani_kut2, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & "_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    End If
                                                End If
                                                ' TimeOfDay gives the time of day, and the parts are
                                                ' not zero-padded. At 9:05:07 the three texts are
                                                ' "9", "5" and "7", so datum becomes "957".
                                                Dim sat As String = TimeOfDay.Hour.ToString
                                                minut = TimeOfDay.Minute.ToString
                                                sekunda = TimeOfDay.Second.ToString
                                                datum = sat & minut & sekunda

                                                ' Day, month and year also go into text without
                                                ' padding, so the fifth of March gives "5" and "3".
                                                dan = Now.Day.ToString
                                                Mjesec = Now.Month.ToString
                                                Godina = Now.Year.ToString
                                                ' ISScijev_ has no "REAL" suffix, because the Like
                                                ' step only matches codes that start with "ISSO", so
                                                ' the comparison uses the bare code.
                                                If object_typeOz(qq, k) = "ISScijev_" Then
                                                    ' The pipe length in the name is twice the first Dn1
                                                    ' value, rounded to four decimals. Example: Dn1
                                                    ' "12.345;2" gives 24.69 and the name
                                                    ' "sISScijev_24_69". The block is
                                                    ' keyed on length alone, not on designation or
                                                    ' angle, and is turned at insertion.
                                                    Dim Duzinacije As Double = Math.Round(CDbl(Dn1Oz(qq, k).Split(";"c)(0)) * 2, 4)
                                                    ' ToString uses the current culture, so the
                                                    ' separator may be '.' or ','. The loop below
                                                    ' handles both.
                                                    Dim Duzina_cijevi2 As String = Duzinacije.ToString
                                                    ' razmak is the text length before any change.
                                                    ' Replacing one character with one character keeps
                                                    ' it valid.
                                                    Dim razmak As Integer = Len(Duzina_cijevi2)
                                                    Dim a As Integer
                                                    ' The separator is swapped one character for one, so
                                                    ' razmak stays valid as loop bound and as Mid length
                                                    ' after the change. Both '.' and ',' are handled, so
                                                    ' the name does not depend on the culture that
                                                    ' formatted the number.
                                                    For a = 1 To razmak
                                                        ' Mid with length 1 takes the single character at
                                                        ' 1-based position a.
                                                        Dim rez_tacka As String = Mid(Duzina_cijevi2, a, 1)
                                                        If rez_tacka = "." Or rez_tacka = "," Then
                                                            ' Example: "24.69" has the separator at a = 3. Left
                                                            ' gives "24" and Mid(…, 4, 2) gives "69", so the
                                                            ' result is "24_69".
                                                            Duzina_cijevi2 = Left(Duzina_cijevi2, a - 1) & "_" & Mid(Duzina_cijevi2, a + 1, razmak - a)

                                                        End If
                                                    Next
                                                    Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                    Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                    ' Pipes with the same rounded length share one
                                                    ' definition. The Dn4 cap of the first such pipe is
                                                    ' kept for all later ones.
                                                    If Block2_Table.Has("s" & object_typeOz(qq, k) & Duzina_cijevi2) = False Then
                                                        'Kreiranje novog bloka
                                                        Block2_Table.UpgradeOpen()
                                                        Dim btr268_ As New BlockTableRecord()
                                                        btr268_.Name = "s" & object_typeOz(qq, k) & Duzina_cijevi2
                                                        ' Pipe: a line from (-Dn1_1, 0) to (Dn4_1, 0). The
                                                        ' Dn4 half circle is centred further out at Dn4_1 +
                                                        ' Dn4_2 so it touches the line end, unlike the
                                                        ' bends, where the centre sits at Dn_1.
                                                        Dim pointSw269 As Point3d = PolarPoint(PtOrig, 3.14159265, Dn1_1)
                                                        Dim acLine287 As Line
                                                        Dim pointSw269ABase1 As Point3d = PolarPoint(PtOrig, 0, Dn4_1)
                                                        Dim pointSw269ABase5 As Point3d = PolarPoint(PtOrig, 0, Dn4_1 + Dn4_2)
                                                        Dim acArc287 As New Arc(pointSw269ABase5, Dn4_2, 1.57079633, -1.57079633)
                                                        acArc287.SetDatabaseDefaults(db)
                                                        acArc287.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc287)
                                                        acLine287 = New Line(pointSw269, pointSw269ABase1)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)

                                                        Block2_Table.Add(btr268_)
                                                        Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                        insert_shema_objekt(razmatrani_kut2, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    Else
                                                        'Insert bloka
                                                        insert_shema_objekt(razmatrani_kut2, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & Duzina_cijevi2, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    End If
                                                End If

                                                ' ISSOdiz is in neither rez_oznaka list, so its name
                                                ' ends in "_n". For example, rotation 90 gives
                                                ' "sISSOdiz_REAL90_n".
                                                If object_typeOz(qq, k) = "ISSOdiz_REAL" Then
                                                    Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                    Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                    If Block2_Table.Has("s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka) = False Then
                                                        'Kreiranje novog bloka
                                                        Block2_Table.UpgradeOpen()
                                                        Dim btr268_ As New BlockTableRecord()
                                                        btr268_.Name = "s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka

                                                        ' ISSOdiz carries its direction in the geometry. The
                                                        ' back leg follows razmatrani_kut2 + 180 degrees,
                                                        ' and the upward leg ends at Dn1_1 - Dn1_2 under a
                                                        ' half circle centred at (0, Dn1_1). The block is
                                                        ' therefore inserted at rotation 0 and its name
                                                        ' includes the angle.
                                                        Dim pointSw269 As Point3d = PolarPoint(PtOrig, razmatrani_kut2 + 3.14159265, Dn1_1 - Dn1_2)
                                                        Dim acLine287 As Line
                                                        Dim pointSw269ABase4 As Point3d = PolarPoint(PtOrig, 1.57079633, Dn1_1)
                                                        Dim pointSw269ABase5 As Point3d = PolarPoint(PtOrig, 1.57079633, Dn1_1 - Dn1_2)
                                                        ' The arc runs counterclockwise from 180 to 0
                                                        ' degrees through 270. It is the lower half of the
                                                        ' circle centred at (0, Dn1_1), and it touches the
                                                        ' upward line at (0, Dn1_1 - Dn1_2).
                                                        Dim acArc287 As New Arc(pointSw269ABase4, Dn1_2, 3.14159265, 0)
                                                        acArc287.SetDatabaseDefaults(db)
                                                        acArc287.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc287)
                                                        acLine287 = New Line(pointSw269, PtOrig)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)
                                                        ' The upward leg is fixed at 90 degrees in every
                                                        ' angle variant. Only the back leg follows
                                                        ' razmatrani_kut2.
                                                        acLine287 = New Line(PtOrig, pointSw269ABase5)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)

                                                        Block2_Table.Add(btr268_)
                                                        Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                        ' The rotation passed is 0 because the direction is
                                                        ' already in the drawing.
                                                        insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    Else
                                                        'Insert bloka
                                                        insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    End If
                                                End If
                                                ' ISSOrc1 also keeps rez_oznaka "n", so its symbols
                                                ' differ only by angle, for example
                                                ' "sISSOrc1_REAL180_n".
                                                If object_typeOz(qq, k) = "ISSOrc1_REAL" Then
                                                    Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                    Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                    If Block2_Table.Has("s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka) = False Then
                                                        'Kreiranje novog bloka
                                                        Block2_Table.UpgradeOpen()
                                                        Dim btr268_ As New BlockTableRecord()
                                                        btr268_.Name = "s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka

                                                        ' ISSOrc1 has a bare leg straight down by Dn1_1 -
                                                        ' Dn1_2 and a capped leg along razmatrani_kut2. It
                                                        ' is inserted at rotation 0, so each angle is its
                                                        ' own block.
                                                        Dim pointSw269 As Point3d = PolarPoint(PtOrig, 4.71238898, Dn1_1 - Dn1_2)
                                                        Dim acLine287 As Line
                                                        Dim pointSw269ABase1 As Point3d = PolarPoint(PtOrig, razmatrani_kut2, Dn1_1)
                                                        Dim pointSw269ABase4 As Point3d = PolarPoint(PtOrig, razmatrani_kut2, Dn1_1 - Dn1_2)
                                                        ' The cap runs from razmatrani_kut2 + 90 to
                                                        ' razmatrani_kut2 - 90 degrees, the half of the
                                                        ' circle facing the origin along the forward leg.
                                                        Dim acArc287 As New Arc(pointSw269ABase1, Dn1_2, razmatrani_kut2 + 1.57079633, razmatrani_kut2 - 1.57079633)
                                                        acArc287.SetDatabaseDefaults(db)
                                                        acArc287.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc287)
                                                        acLine287 = New Line(pointSw269, PtOrig)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)
                                                        acLine287 = New Line(PtOrig, pointSw269ABase4)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)

                                                        Block2_Table.Add(btr268_)
                                                        Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                        insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    Else
                                                        'Insert bloka
                                                        insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    End If
                                                End If
                                                ' ISSOb902 is in the first rez_oznaka list, so its
                                                ' name carries both the angle and the shortened
                                                ' designation, for example "sISSOb902_REAL90_10070".
                                                If object_typeOz(qq, k) = "ISSOb902_REAL" Then
                                                    Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                    Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                    If Block2_Table.Has("s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka) = False Then
                                                        'Kreiranje novog bloka
                                                        Block2_Table.UpgradeOpen()
                                                        Dim btr268_ As New BlockTableRecord()
                                                        btr268_.Name = "s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka

                                                        ' ISSOb902 has a bare back leg opposite
                                                        ' razmatrani_kut2, a capped leg along it and a
                                                        ' capped leg straight up. The direction is in the
                                                        ' geometry and insertion uses rotation 0.
                                                        Dim pointSw269 As Point3d = PolarPoint(PtOrig, razmatrani_kut2 + 3.14159265, Dn1_1 - Dn1_2)
                                                        Dim acLine287 As Line
                                                        Dim pointSw269ABase1 As Point3d = PolarPoint(PtOrig, razmatrani_kut2, Dn1_1)
                                                        Dim pointSw269ABase4 As Point3d = PolarPoint(PtOrig, razmatrani_kut2, Dn1_1 - Dn1_2)
                                                        Dim pointSw269ABase7 As Point3d = PolarPoint(PtOrig, 1.57079633, Dn1_1)
                                                        Dim pointSw269ABase8 As Point3d = PolarPoint(PtOrig, 1.57079633, Dn1_1 - Dn1_2)
                                                        ' The upward cap is the same lower half circle at
                                                        ' (0, Dn1_1) that ISSOdiz uses.
                                                        Dim acArc287 As New Arc(pointSw269ABase7, Dn1_2, 3.14159265, 0)
                                                        acArc287.SetDatabaseDefaults(db)
                                                        acArc287.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc287)
                                                        ' The second cap faces the origin along
                                                        ' razmatrani_kut2 and is built the same way as the
                                                        ' ISSOrc1 cap.
                                                        Dim acArc288 As New Arc(pointSw269ABase1, Dn1_2, razmatrani_kut2 + 1.57079633, razmatrani_kut2 - 1.57079633)
                                                        acArc288.SetDatabaseDefaults(db)
                                                        acArc288.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc288)
                                                        acLine287 = New Line(pointSw269ABase4, PtOrig)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)
                                                        acLine287 = New Line(pointSw269, PtOrig)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)
                                                        acLine287 = New Line(PtOrig, pointSw269ABase8)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)

                                                        Block2_Table.Add(btr268_)
                                                        Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                        insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    Else
                                                        'Insert bloka
                                                        insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    End If
                                                End If
                                                ' ISSOrt keeps rez_oznaka "n". For a block written
                                                ' by Rt, Dn1_1 is kInsR and Dn1_2 is kInsLM, so
                                                ' these sizes set its legs and caps.
                                                If object_typeOz(qq, k) = "ISSOrt_REAL" Then
                                                    Dim PtOrig As Point3d = New Point3d(0, 0, 0)
                                                    Dim Block2_Table As BlockTable = Tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                                                    If Block2_Table.Has("s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka) = False Then
                                                        'Kreiranje novog bloka
                                                        Block2_Table.UpgradeOpen()
                                                        Dim btr268_ As New BlockTableRecord()
                                                        btr268_.Name = "s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka

                                                        ' ISSOrt has the same capped forward and upward legs
                                                        ' as ISSOb902, but its bare leg points straight down
                                                        ' instead of backwards.
                                                        Dim pointSw269 As Point3d = PolarPoint(PtOrig, 4.71238898, Dn1_1 - Dn1_2)
                                                        Dim acLine287 As Line
                                                        Dim pointSw269ABase1 As Point3d = PolarPoint(PtOrig, razmatrani_kut2, Dn1_1)
                                                        Dim pointSw269ABase4 As Point3d = PolarPoint(PtOrig, razmatrani_kut2, Dn1_1 - Dn1_2)
                                                        Dim pointSw269ABase7 As Point3d = PolarPoint(PtOrig, 1.57079633, Dn1_1)
                                                        Dim pointSw269ABase8 As Point3d = PolarPoint(PtOrig, 1.57079633, Dn1_1 - Dn1_2)
                                                        Dim acArc287 As New Arc(pointSw269ABase7, Dn1_2, 3.14159265, 0)
                                                        acArc287.SetDatabaseDefaults(db)
                                                        acArc287.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc287)
                                                        Dim acArc288 As New Arc(pointSw269ABase1, Dn1_2, razmatrani_kut2 + 1.57079633, razmatrani_kut2 - 1.57079633)
                                                        acArc288.SetDatabaseDefaults(db)
                                                        acArc288.ColorIndex = 50
                                                        btr268_.AppendEntity(acArc288)
                                                        acLine287 = New Line(pointSw269ABase4, PtOrig)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)
                                                        acLine287 = New Line(pointSw269, PtOrig)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)
                                                        acLine287 = New Line(PtOrig, pointSw269ABase8)
                                                        acLine287.SetDatabaseDefaults(db)
                                                        acLine287.ColorIndex = 50
                                                        btr268_.AppendEntity(acLine287)

                                                        Block2_Table.Add(btr268_)
                                                        Tr.AddNewlyCreatedDBObject(btr268_, True)
                                                        insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), btr268_.Name, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    Else
                                                        'Insert bloka
                                                        insert_shema_objekt(0, Dn1Oz(qq, k), Not3Oz(qq, k), Not2Oz(qq, k), "s" & object_typeOz(qq, k) & rez_razm & "_" & rez_oznaka, Pt_ins, Dn1Oz(qq, k), Dn2Oz(qq, k), Dn3Oz(qq, k), Dn4Oz(qq, k), Dn5Oz(qq, k), Dn6Oz(qq, k), OznakaOz(qq, k), OpisOz(qq, k), GradOz(qq, k), ZoneOz(qq, k), PrirubnicaOz(qq, k), object_typeOz(qq, k), Not1Oz(qq, k), Not2Oz(qq, k), Not3Oz(qq, k))
                                                    End If
                                                End If

                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        Next
                    End If
                End If
                ' Block definitions created above exist only once this commit runs. When the
                ' selection or point prompt ended without OK, nothing was added and the commit
                ' changes nothing.
                Tr.Commit()
            End Using
        ElseIf rStat = PromptStatus.Cancel Then
        ElseIf rStat = PromptStatus.Error Then
        End If
    End Sub

    ''' <summary>
    ''' This is a platform invoke of the user32 SetFocus function. Auto lets the runtime pick the
    ''' character set, and the return value is the handle of the window that had focus before.
    ''' </summary>
    Public Declare Auto Function SetFocus Lib "user32.dll" (ByVal hWnd As IntPtr) As IntPtr
    ''' <summary>
    ''' Only UKLJUCI_ROLLOVER reads this field, and only the text "1" switches the hover handler on.
    ''' </summary>
    Public ROLLOVER_ As String
    ''' <summary>
    ''' ISS_O_PROVODNICI draws the schematic with Prastara_shema; after an error it runs it once more.
    ''' </summary>
    Public Sub ISshema()
        ' ISshema calls the schematic directly with no error handling of its own. Any exception
        ' from Prastara_shema reaches its caller.
        Prastara_shema()
    End Sub
    Public Sub ISshema1()
        ' ISshema1 does exactly what ISshema does.
        Prastara_shema()
    End Sub

    ''' <summary>
    ''' With no As clause the function returns Object, so the True below is returned boxed.
    ''' </summary>
    Public Function UKLJUCI_ROLLOVER()
        ' Only the exact string "1" turns the hover display on. Any other value, including
        ' Nothing, skips it, and True is returned either way.
        If ROLLOVER_ = "1" Then
            ' Focus is handed to the main window handle before the handler is attached.
            SetFocus(Application.MainWindow.Handle)
            ' Each call with ROLLOVER_ = "1" adds the handler again, so repeated calls give
            ' repeated hover events until matched by as many removals.
            AddHandler Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf AppExtension.Editor_PointMonitorXData

        End If
        ' The result does not depend on ROLLOVER_, so a caller cannot tell from it whether the
        ' handler was attached.
        Return True

    End Function
    ''' <summary>
    ''' This also has no As clause and returns a boxed True whatever happened.
    ''' </summary>
    Public Function GASI_ROLLOVER()

        ' Focus goes to the main window first, the same as when the handler is attached.
        SetFocus(Application.MainWindow.Handle)
        ' This detaches from the editor of whichever document is active now, so it only undoes the
        ' attach made while that same document was active. Each call removes one attachment.
        RemoveHandler Application.DocumentManager.MdiActiveDocument.Editor.PointMonitor, AddressOf AppExtension.Editor_PointMonitorXData
        ' RemoveHandler with no matching attachment changes nothing, so calling this when hover is
        ' off is harmless and still returns True.
        Return True


    End Function
End Module
