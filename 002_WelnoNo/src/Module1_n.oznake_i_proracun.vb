Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Module Module1_n

    ''' <summary>
    ''' Auto-numbered labels of vertical pipes (ISSCADCOM14). Each picked point gets the text "V"
    ''' and the next number; numbering goes on from the highest number already written on a label
    ''' in the drawing. Enter or Esc ends the command.
    ''' </summary>
    Public Sub oznaka_vertikale()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim broj As Integer = 0

        Dim oTValue(1) As TypedValue
        oTValue.SetValue(New TypedValue(DxfCode.Start, "TEXT"), 0)
        oTValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISStekst"), 1)
        Dim oPSR As PromptSelectionResult = doc.Editor.SelectAll(New SelectionFilter(oTValue))
        If oPSR.Status = PromptStatus.OK Then
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each oID As ObjectId In oPSR.Value.GetObjectIds()
                    ' Entry 2 of the label's ISStekst data is its number, "0" for a single label.
                    Dim podaci() As TypedValue = tr.GetObject(oID, OpenMode.ForRead).GetXDataForApplication("ISStekst").AsArray()
                    If UBound(podaci) >= 2 AndAlso Val(podaci(2).Value) > broj Then broj = Val(podaci(2).Value)
                Next
            End Using
        End If

        Do
            Dim res As PromptPointResult = doc.Editor.GetPoint(New PromptPointOptions(vbLf & "Oznacite mjesto oznake vertikale:"))
            If res.Status <> PromptStatus.OK Then Exit Do
            broj = broj + 1
            crtaj_oznaku("V" & broj, broj, res.Value)
        Loop
    End Sub

    ''' <summary>
    ''' One label of a vertical pipe (ISSCADCOM15) with the text the user types. An empty text, Esc
    ''' or no point draws nothing.
    ''' </summary>
    Public Sub oznaka_vertikale_1()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim pso As New PromptStringOptions(vbLf & "Unesite oznaku vertikale:")
        pso.AllowSpaces = True
        Dim tekst As PromptResult = doc.Editor.GetString(pso)
        If tekst.Status <> PromptStatus.OK OrElse tekst.StringResult = "" Then Exit Sub

        Dim res As PromptPointResult = doc.Editor.GetPoint(New PromptPointOptions(vbLf & "Oznacite mjesto oznake vertikale:"))
        If res.Status <> PromptStatus.OK Then Exit Sub
        crtaj_oznaku(tekst.StringResult, 0, res.Value)
    End Sub

    ''' <summary>
    ''' Writes a label text on the current layer, left and middle aligned on the point, in the text
    ''' style of the calculation table, and tags it with ISStekst data (text, number) so that the copy,
    ''' move and erase commands find it.
    ''' </summary>
    Sub crtaj_oznaku(ByVal tekst As String, ByVal broj As Integer, ByVal tocka As Point3d)
        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim id As ObjectId
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim acBlkTblRec As BlockTableRecord = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim oznaka_txt As New DBText
            oznaka_txt.SetDatabaseDefaults(db)
            oznaka_txt.HorizontalMode = TextHorizontalMode.TextLeft
            oznaka_txt.VerticalMode = TextVerticalMode.TextVerticalMid
            oznaka_txt.AlignmentPoint = New Point3d(tocka.X, tocka.Y, 0)
            oznaka_txt.Rotation = 0
            oznaka_txt.Height = VIS_TEKSTA
            oznaka_txt.WidthFactor = 0.8
            oznaka_txt.TextString = tekst
            id = acBlkTblRec.AppendEntity(oznaka_txt)
            tr.AddNewlyCreatedDBObject(oznaka_txt, True)
            tr.Commit()
        End Using
        XDATA_proracun(id, "ISStekst", {tekst, broj.ToString})
    End Sub

    ''' <summary>
    ''' Places a calculation-point tag (ISSOPRORACUNA): the block ISS_tocka_proracuna, drawn like
    ''' the insertBlock target, on layer ISScad_PRORACUN, with an empty ISSproracun record that
    ''' holds the position name from the palette (entry 17). The position name is written beside
    ''' it. An empty or cancelled point draws nothing.
    ''' </summary>
    Public Sub oznaka_proracuna()
        Dim jig As New insertBlock
        jig.StartJig()
        If crt_ident = 0 Then Exit Sub

        Dim db As Database = Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim pozicija As String = mypalleteWD.TextBox1.Text
        Dim id As ObjectId
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' The block is defined once per drawing, with the radii of the insertBlock preview.
            If acBlkTbl.Has("ISS_tocka_proracuna") = False Then
                acBlkTbl.UpgradeOpen()
                Dim btr As New BlockTableRecord
                btr.Name = "ISS_tocka_proracuna"
                acBlkTbl.Add(btr)
                tr.AddNewlyCreatedDBObject(btr, True)
                For Each dio As Double In {1, 1.2, 1.4, 1.6, 1.8, 2, 3, 4, 5}
                    Dim krug As New Circle
                    krug.Center = New Point3d(0, 0, 0)
                    krug.Radius = 1.6 / dio
                    krug.ColorIndex = 111
                    btr.AppendEntity(krug)
                    tr.AddNewlyCreatedDBObject(krug, True)
                Next
            End If
            Dim acBlkTblRec As BlockTableRecord = tr.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim br As New BlockReference(tocka_ubacaja, acBlkTbl("ISS_tocka_proracuna"))
            br.SetDatabaseDefaults(db)
            br.Layer = "ISScad_PRORACUN"
            id = acBlkTblRec.AppendEntity(br)
            tr.AddNewlyCreatedDBObject(br, True)
            tr.Commit()
        End Using

        ' Entries 1 to 16 are the outlet sums, 17 the position, 18 the method letter ("0" until
        ' proracun_ has run, so the table of an uncalculated tag draws nothing), 19 to 25 results.
        Dim zapis As New List(Of String)
        For i = 1 To 25
            zapis.Add("0")
        Next
        zapis(16) = pozicija
        XDATA_proracun(id, "ISSproracun", zapis)
        crtaj_oznaku(pozicija, 0, PolarPoint(tocka_ubacaja, kut0, 2))
    End Sub

    ''' <summary>
    ''' Copies the selected ISS objects (ISSCADCOM17) from a base point to a second point.
    ''' </summary>
    Public Sub kopirajobjekte()
        premjesti_objekte(True)
    End Sub

    ''' <summary>
    ''' Moves the selected ISS objects (ISSCADCOM19) from a base point to a second point.
    ''' </summary>
    Public Sub pomakniobjekte()
        premjesti_objekte(False)
    End Sub

    ''' <summary>
    ''' Selection with the five-application filter of ISSCADCOM20, then a base point and a second
    ''' point; the objects, or clones of them, are moved by the difference. An empty selection or
    ''' a cancelled point changes nothing.
    ''' </summary>
    Sub premjesti_objekte(ByVal kopija As Boolean)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim values(6) As TypedValue
        values.SetValue(New TypedValue(DxfCode.Operator, "<or"), 0)
        values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad"), 1)
        values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 2)
        values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSproracun"), 3)
        values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISStekst"), 4)
        values.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt3D"), 5)
        values.SetValue(New TypedValue(DxfCode.Operator, "or>"), 6)
        Dim selRes As PromptSelectionResult = doc.Editor.GetSelection(New SelectionFilter(values))
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim prva As PromptPointResult = doc.Editor.GetPoint(New PromptPointOptions(vbLf & "Oznacite baznu tocku:"))
        If prva.Status <> PromptStatus.OK Then Exit Sub
        Dim ppo As New PromptPointOptions(vbLf & "Oznacite drugu tocku:")
        ppo.UseBasePoint = True
        ppo.BasePoint = prva.Value
        Dim druga As PromptPointResult = doc.Editor.GetPoint(ppo)
        If druga.Status <> PromptStatus.OK Then Exit Sub

        Dim pomak As Matrix3d = Matrix3d.Displacement(druga.Value - prva.Value)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each oid As ObjectId In selRes.Value.GetObjectIds()
                Dim ent As Entity = tr.GetObject(oid, OpenMode.ForWrite)
                If kopija Then
                    ent = CType(ent.Clone(), Entity)
                    btr.AppendEntity(ent)
                    tr.AddNewlyCreatedDBObject(ent, True)
                End If
                ent.TransformBy(pomak)
            Next
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' The flow calculation (ISSPRORACUNQ). The user picks a calculation tag and selects the
    ''' outlets (blocks with ISSproracun1 data) that drain to it. Fixtures are counted by type;
    ''' type 15 is a rain outlet whose area in m2 is summed. With the coefficients that
    ''' PROVJERI_koeficijente loaded for the method on the palette:
    '''   DIN 1986 (D) and HRN EN 12056 (H): Qs = K * sqrt(sum of count * unit value), with K 0.5,
    '''   0.7, 1.0 or 1.2 for building type 1 to 4 (the 15th value of the set);
    '''   Saming (S): per fixture P = 100 / sqrt(count * Ke) percent (at most 100) and
    '''   Q = count * P * Qo / 100, Qs = sum of Q.
    ''' Rain flow is r * A * C with r = 300 l/s/ha and C = 1; the drainage type on the palette keeps
    ''' sanitary, rain or both. The pipe size comes from automatsko_dimenzioniranje_vertikale_* for
    ''' a stack, else from automatsko_dimenzioniranje with the minimum size and fill of the
    ''' palette. The results are written to the tag as the records ISPIS_PODATKA_PRORACUNA reads.
    ''' Example (DIN, dwelling): a WC (2.5) and a basin (0.5) give 0.5 * sqrt(3) = 0.866 l/s.
    ''' </summary>
    Public Sub proracun_()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        Dim peo As New PromptEntityOptions(vbLf & "Oznacite oznaku protoka:")
        peo.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        peo.AddAllowedClass(GetType(BlockReference), True)
        Dim per As PromptEntityResult = ed.GetEntity(peo)
        If per.Status <> PromptStatus.OK Then Exit Sub

        Dim oTValue(0) As TypedValue
        oTValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSproracun1"), 0)
        ed.WriteMessage(vbLf & "Oznacite izljevna mjesta:")
        Dim psr As PromptSelectionResult = ed.GetSelection(New SelectionFilter(oTValue))
        If psr.Status <> PromptStatus.OK Then Exit Sub

        ' broj(0) to broj(14) count the outlets of each type, broj(15) sums the rain areas in m2.
        Dim broj(15) As Double
        Dim pozicija As String
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim rb As ResultBuffer = tr.GetObject(per.ObjectId, OpenMode.ForRead).GetXDataForApplication("ISSproracun")
            If rb Is Nothing Then Exit Sub
            pozicija = rb.AsArray()(17).Value.ToString
            For Each oid As ObjectId In psr.Value.GetObjectIds()
                Dim podaci() As TypedValue = tr.GetObject(oid, OpenMode.ForRead).GetXDataForApplication("ISSproracun1").AsArray()
                For i = 1 To Math.Min(15, UBound(podaci))
                    If podaci(i).Value.ToString = "1" Then broj(i - 1) = broj(i - 1) + 1
                Next
                If UBound(podaci) >= 16 AndAlso podaci(15).Value.ToString = "1" Then broj(15) = broj(15) + u_broj(podaci(16).Value.ToString)
            Next
        End Using

        Dim metoda As String = "D"
        Dim koef As List(Of Double) = DIN_1986
        If mypalleteWD.RadioButton3.Checked = True Then metoda = "H" : koef = HRN
        If mypalleteWD.RadioButton2.Checked = True Then metoda = "S" : koef = SAMING_K

        Dim suma As Double = 0
        Dim q_san As Double = 0
        Dim K As Double = 0
        Dim P(13) As Double
        Dim G(13) As Double
        For i = 0 To 13
            suma = suma + broj(i) * koef(i)
            If metoda = "S" And broj(i) > 0 Then
                P(i) = Math.Round(Math.Min(100, 100 / Math.Sqrt(broj(i) * koef(i))), 2)
                G(i) = SAMING_Q(i)
                q_san = q_san + broj(i) * P(i) * G(i) / 100
            End If
        Next
        If metoda <> "S" Then
            Dim K_zgrade() As Double = {0.5, 0.5, 0.7, 1.0, 1.2}
            K = K_zgrade(CInt(koef(14)))
            q_san = K * Math.Sqrt(suma)
        End If
        q_san = Math.Round(q_san, 3)

        ' RadioButton7 sanitary only, RadioButton8 rain only, RadioButton9 both.
        Dim q_obor As Double = 0
        If mypalleteWD.RadioButton7.Checked = False Then q_obor = broj(15) * 0.03
        If mypalleteWD.RadioButton8.Checked = True Then q_san = 0
        Dim q_uk As Double = Math.Round(q_san + q_obor, 3)

        Dim profil As Object
        If mypalleteWD.RadioButton4.Checked = True Then
            profil = automatsko_dimenzioniranje_vertikale_PVC(q_uk, 0.33)
            If Mat_kan = "SML" Then profil = automatsko_dimenzioniranje_vertikale_SML(q_uk, 0.33)
            If Mat_kan = "As" Then profil = automatsko_dimenzioniranje_vertikale_As(q_uk, 0.33)
        Else
            profil = automatsko_dimenzioniranje(q_uk, mypalleteWD.NumericUpDown1.Value, mypalleteWD.NumericUpDown2.Value)
        End If

        ' ISSproracun: 1-15 counts, 16 area m2, 17 position, 18 method, 19 total flow, 20 DN,
        ' 21 sanitary flow, 22-24 unused, 25 area ha.
        Dim zapis As New List(Of String)
        For i = 0 To 15
            zapis.Add(broj(i).ToString)
        Next
        zapis.AddRange({pozicija, metoda, q_uk.ToString, profil.ToString, q_san.ToString, "0", "0", "0", (broj(15) / 10000).ToString})
        ' ISSproracunK: the 14 unit values and K; ISSproracunK1 and K2: the Saming P and Qo.
        Dim zapisK As New List(Of String)
        Dim zapisP As New List(Of String)
        Dim zapisG As New List(Of String)
        For i = 0 To 13
            zapisK.Add(koef(i).ToString)
            zapisP.Add(P(i).ToString)
            zapisG.Add(G(i).ToString)
        Next
        zapisK.Add(K.ToString)
        XDATA_proracun(per.ObjectId, "ISSproracun", zapis)
        XDATA_proracun(per.ObjectId, "ISSproracunK", zapisK)
        XDATA_proracun(per.ObjectId, "ISSproracunK1", zapisP)
        XDATA_proracun(per.ObjectId, "ISSproracunK2", zapisG)
        ed.WriteMessage(vbLf & "POZICIJA " & pozicija & ": Q = " & q_uk & " l/s, DN " & profil.ToString & vbLf)
    End Sub

    ''' <summary>
    ''' Reads a number stored with either decimal separator, as ISPIS_PODATKA_PRORACUNA does.
    ''' </summary>
    Function u_broj(ByVal tekst As String) As Double
        Dim separator As Double = 0.6
        If Mid(separator.ToString, 2, 1) = "." Then Return CDbl(tekst.Replace(",", "."))
        Return CDbl(tekst.Replace(".", ","))
    End Function

    ''' <summary>
    ''' Writes one XData record: the application name, registered when missing, and the values as
    ''' strings. Like XDATA_, but with any number of values (the calculation records hold 25).
    ''' </summary>
    Public Sub XDATA_proracun(ByVal ID_objekta As ObjectId, ByVal aplikacija As String, ByVal podaci As IEnumerable(Of String))
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        Using acLckDoc As DocumentLock = acDoc.LockDocument()
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim obj_ent As DBObject = acTrans.GetObject(ID_objekta, OpenMode.ForWrite)
                Dim obj_regapptable As RegAppTable = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                If obj_regapptable.Has(aplikacija) = False Then
                    obj_regapptable.UpgradeOpen()
                    Dim obj_regapptablerec As New RegAppTableRecord
                    obj_regapptablerec.Name = aplikacija
                    obj_regapptable.Add(obj_regapptablerec)
                    acTrans.AddNewlyCreatedDBObject(obj_regapptablerec, True)
                End If
                Dim zapis As New List(Of TypedValue)
                zapis.Add(New TypedValue(1001, aplikacija))
                For Each podatak As String In podaci
                    zapis.Add(New TypedValue(1000, podatak))
                Next
                obj_ent.XData = New ResultBuffer(zapis.ToArray())
                acTrans.Commit()
            End Using
        End Using
    End Sub

End Module
