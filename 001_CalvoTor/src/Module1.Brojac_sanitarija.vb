' Counts sanitary fixture blocks picked by the user and shows the totals in the grid of a modal
' form. It also offers a routine that clears highlighting from a similar selection, and a helper
' that snaps small or large angle values to zero. brojac_san selects block insertions carrying
' "ISSObjekt" extended data and reads positional XData fields from each one. It keeps blocks whose
' marker field starts with "ISS" and tags each known fixture type with ":1". It then sorts these
' tags and folds them into one grid row per type with its count. Both selection routines work
' inside a transaction that is committed before they return, and frm11_b's grid is the shared
' state filled before the dialog opens.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Partial Public Module Module1

    ''' <summary>
    ''' The grid is cleared first, so each run shows only the counts for the current selection. If
    ''' the user cancels the prompt, the method leaves before the dialog opens and the grid stays
    ''' empty.
    ''' </summary>
    Public Sub brojac_san()
        Dim cijev1 As String = "0"
        Dim kolj1 As String = "0"
        Dim slivnik1 As String = "0"
        Dim odzracnik1 As String = "0"
        Dim ventil1 As String = "0"
        Dim regulator1 As String = "0"
        Dim wc_skoljka1 As String = "0"
        Dim pisoar1 As String = "0"
        Dim bide1 As String = "0"
        Dim tus_kada1 As String = "0"
        Dim lezeca_kada1 As String = "0"
        Dim oznakaBloka As String = "0"
        Dim umivaonik1 As String = "0"
        Dim vrstaSanitarije As String = "0"
        Dim perilica_suda1 As String = "0"

        frm11_b.DataGridView1.Rows.Clear()

        ' ODABIR svih objekata
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        ' The filter lets through only block insertions that have XData registered under
        ' "ISSObjekt", so blocks without that application's data are never offered.
        Dim sfilter(1) As TypedValue
        sfilter.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        sfilter.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 1)
        Dim SelFilter As SelectionFilter = New SelectionFilter(sfilter)

        Dim pr As PromptSelectionResult = doc.Editor.GetSelection(SelFilter)
        If pr.Status <> PromptStatus.OK Then Exit Sub

        Using trans As Transaction = db.TransactionManager.StartTransaction()
            Dim SS As SelectionSet = pr.Value

            ' In VB, declaring an array with SS.Count gives it SS.Count + 1 slots, so there is
            ' always at least one slot left as Nothing. brojac indexes these slots.
            Dim dodano3(SS.Count) As String
            Dim dodano1(SS.Count) As String
            Dim dodano2(SS.Count) As String

            Dim ids As ObjectIdCollection = New ObjectIdCollection()
            ' brojac advances once per processed id, but the Continue For at the marker check
            ' skips the increment, so a rejected block's slot is reused by the next id.
            Dim brojac As Integer = 0
            ids = New ObjectIdCollection(SS.GetObjectIds())
            ' The fields are declared outside this loop and are reset to "0" for each block, so a
            ' block with fewer XData items gets "0" for the missing positions.
            For Each id As ObjectId In ids
                Dim obj As Entity = trans.GetObject(id, OpenMode.ForRead)
                If TypeOf (obj) Is BlockReference Then
                    Dim br As BlockReference = obj

                    ' Otvaramo tabelu i njene rekorde (u ovom slučaju samo jedan) u 
                    ' modu čitanja, kako bismo mogli proveriti da li naš RegAppTableRecord
                    ' već postoji, a zatim, ako ne postoji, napravljen i dodat u tabelu:
                    Dim rat As RegAppTable = trans.GetObject(db.RegAppTableId, OpenMode.ForRead)

                    ' The application name is registered only if it is missing, and only then is
                    ' the table opened for write. Because Has is true afterwards, this happens at
                    ' most once per run, and the new record persists only through the Commit at
                    ' the end.
                    If Not rat.Has("ISSObjekt") Then
                        rat.UpgradeOpen()
                        Dim ratr As New RegAppTableRecord
                        ratr.Name = "ISSObjekt"
                        rat.Add(ratr)
                        trans.AddNewlyCreatedDBObject(ratr, True)
                    End If

                    Dim indeks As Integer = 0
                    cijev1 = "0" : kolj1 = "0" : slivnik1 = "0" : odzracnik1 = "0" : ventil1 = "0"
                    regulator1 = "0" : wc_skoljka1 = "0" : pisoar1 = "0" : bide1 = "0" : tus_kada1 = "0"
                    lezeca_kada1 = "0" : oznakaBloka = "0" : umivaonik1 = "0" : vrstaSanitarije = "0" : perilica_suda1 = "0"
                    ' Position 0 of the returned buffer is the application-name entry itself, so
                    ' it is counted but never stored. Data fields start at position 1, and any
                    ' items past position 15 are ignored.
                    For Each tv As TypedValue In br.GetXDataForApplication("ISSObjekt")
                        If indeks = 1 Then cijev1 = tv.Value.ToString
                        If indeks = 2 Then kolj1 = tv.Value.ToString
                        If indeks = 3 Then slivnik1 = tv.Value.ToString
                        If indeks = 4 Then odzracnik1 = tv.Value.ToString
                        If indeks = 5 Then ventil1 = tv.Value.ToString
                        If indeks = 6 Then regulator1 = tv.Value.ToString
                        If indeks = 7 Then wc_skoljka1 = tv.Value.ToString
                        If indeks = 8 Then pisoar1 = tv.Value.ToString
                        If indeks = 9 Then bide1 = tv.Value.ToString
                        If indeks = 10 Then tus_kada1 = tv.Value.ToString
                        If indeks = 11 Then lezeca_kada1 = tv.Value.ToString
                        If indeks = 12 Then oznakaBloka = tv.Value.ToString
                        If indeks = 13 Then umivaonik1 = tv.Value.ToString
                        If indeks = 14 Then vrstaSanitarije = tv.Value.ToString
                        If indeks = 15 Then perilica_suda1 = tv.Value.ToString

                        indeks = indeks + 1
                    Next tv

                    'zamjeni zarez s točkom ili obrnuto
                    Dim str As String
                    Dim Zarez As Double

                    ' Formatting 0.6 with the current culture yields "0.6" or "0,6", so Mid's
                    ' 1-based position 2 is the decimal separator, and every field is rewritten to
                    ' use it. For example, under a comma culture "1.5" becomes "1,5". Text fields
                    ' such as oznakaBloka and vrstaSanitarije go through the same replacement.
                    Zarez = 0.6
                    str = Zarez.ToString
                    If Mid(str, 2, 1) = "." Then

                        cijev1 = cijev1.Replace(",", ".")
                        kolj1 = kolj1.Replace(",", ".")
                        slivnik1 = slivnik1.Replace(",", ".")
                        odzracnik1 = odzracnik1.Replace(",", ".")
                        ventil1 = ventil1.Replace(",", ".")
                        regulator1 = regulator1.Replace(",", ".")
                        wc_skoljka1 = wc_skoljka1.Replace(",", ".")
                        pisoar1 = pisoar1.Replace(",", ".")
                        bide1 = bide1.Replace(",", ".")
                        tus_kada1 = tus_kada1.Replace(",", ".")
                        lezeca_kada1 = lezeca_kada1.Replace(",", ".")
                        oznakaBloka = oznakaBloka.Replace(",", ".")
                        umivaonik1 = umivaonik1.Replace(",", ".")
                        vrstaSanitarije = vrstaSanitarije.Replace(",", ".")
                        perilica_suda1 = perilica_suda1.Replace(",", ".")

                    End If
                    If Mid(str, 2, 1) = "," Then
                        cijev1 = cijev1.Replace(".", ",")
                        kolj1 = kolj1.Replace(".", ",")
                        slivnik1 = slivnik1.Replace(".", ",")
                        odzracnik1 = odzracnik1.Replace(".", ",")
                        ventil1 = ventil1.Replace(".", ",")
                        regulator1 = regulator1.Replace(".", ",")
                        wc_skoljka1 = wc_skoljka1.Replace(".", ",")
                        pisoar1 = pisoar1.Replace(".", ",")
                        bide1 = bide1.Replace(".", ",")
                        tus_kada1 = tus_kada1.Replace(".", ",")
                        lezeca_kada1 = lezeca_kada1.Replace(".", ",")
                        oznakaBloka = oznakaBloka.Replace(".", ",")
                        umivaonik1 = umivaonik1.Replace(".", ",")
                        vrstaSanitarije = vrstaSanitarije.Replace(".", ",")
                        perilica_suda1 = perilica_suda1.Replace(".", ",")
                    End If


                    ' Only blocks whose item 12 begins with "ISS" are counted. A block whose XData
                    ' stops before position 12 keeps the default "0" and is skipped.
                    If Left(oznakaBloka, 3) <> "ISS" Then Continue For

                    dodano1(brojac) = vrstaSanitarije
                    dodano2(brojac) = perilica_suda1

                    ' A type that is not one of the listed names leaves dodano3(brojac) as
                    ' Nothing, so it produces no row. A block typed "IssObjekt" is excluded by
                    ' this outer test.
                    If dodano1(brojac) <> "IssObjekt" Then

                        If dodano1(brojac) = "WC skoljka" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Pisoar" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Bide" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Tus kada" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Lezeca kada" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Jacuzzi" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Umivaonik" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Perilica rublja" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Perilica suda" Then dodano3(brojac) = dodano1(brojac) + ":1"
                        If dodano1(brojac) = "Sudoper" Then dodano3(brojac) = dodano1(brojac) + ":1"

                        If dodano1(brojac) = "Trocadero" Then dodano3(brojac) = dodano1(brojac) + ":1"

                    End If

                End If
                brojac = brojac + 1
            Next id
            ' Sorting moves the Nothing entries to the front and places equal type tags next to
            ' each other. The loop below skips the Nothing entries, because VB's = treats Nothing
            ' as equal to "".
            Array.Sort(dodano3)

            Dim brojac1 As Integer = 0

            ' Each non-empty tag starts a new row with its name and a count of 1, and is then
            ' cleared. The inner scan adds 1 for every later match and clears it too, so each type
            ' appears in only one row. Example: "Bide:1", "Umivaonik:1", "Umivaonik:1" give the
            ' rows Bide 1 and Umivaonik 2.
            For i = 0 To UBound(dodano3)
                Dim dodano5() As String
                If dodano3(i) <> "" Then
                    dodano5 = dodano3(i).Split(":"c)

                    frm11_b.DataGridView1.Rows.Add()

                    frm11_b.DataGridView1.Rows(brojac1).Cells(0).Value = dodano5(0)
                    frm11_b.DataGridView1.Rows(brojac1).Cells(1).Value = dodano5(1)
                    dodano3(i) = ""

                    For j = 0 To UBound(dodano3)
                        Dim dodano5T() As String
                        If dodano3(j) <> "" Then
                            dodano5T = dodano3(j).Split(":"c)

                            If dodano5(0) = dodano5T(0) Then
                                Dim broj As Double
                                ' The cell holds text, so CDbl parses it with the current culture,
                                ' and the new total is written back as text. For example, "1" plus
                                ' 1 gives "2".
                                broj = CDbl(frm11_b.DataGridView1.Rows(brojac1).Cells(1).Value) + CDbl(dodano5T(1))

                                frm11_b.DataGridView1.Rows(brojac1).Cells(1).Value = broj.ToString

                                dodano3(j) = ""
                            End If

                        End If
                    Next

                    ' brojac1 is the index of the row just added for the current type. It matches
                    ' the grid's rows because the grid was cleared at the start.
                    brojac1 = brojac1 + 1

                End If
            Next

            ' za kraj transakcije
            trans.Commit()
        End Using

        ' The dialog opens after the transaction has ended, with the grid already filled.
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm11_b)

    End Sub

    ''' <summary>
    ''' Prompts with the same filter as brojac_san and turns off highlighting on each selected block
    ''' reference. Nothing happens if the prompt is cancelled.
    ''' </summary>
    Public Sub odabir()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        ' Poćetak transakcije
        Using trans As Transaction = doc.Database.TransactionManager.StartTransaction()

            ' Odabir blok objekata
            Dim sfilter(1) As TypedValue
            sfilter.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
            sfilter.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 1)
            Dim SelFilter As SelectionFilter = New SelectionFilter(sfilter)

            Dim pr As PromptSelectionResult = doc.Editor.GetSelection(SelFilter)
            If pr.Status = PromptStatus.OK Then
                Dim SS As SelectionSet = pr.Value
                Dim ids As ObjectIdCollection = New ObjectIdCollection()
                ids = New ObjectIdCollection(SS.GetObjectIds())
                For Each id As ObjectId In ids
                    Dim obj As Entity = trans.GetObject(id, OpenMode.ForRead)


                    ' micanje unhighlight
                    If TypeOf (obj) Is BlockReference Then
                        Dim br As BlockReference = obj
                        br.Unhighlight()
                    End If
                Next
            End If
            ' za kraj transakcije
            trans.Commit()
        End Using

    End Sub

    ''' <summary>
    ''' Returns the input unchanged, except that values strictly between -0.035 and 0.035, or above
    ''' 6.25318531, become 0. Example: 0.02 gives 0, -0.1 gives -0.1, 6.26 gives 0, and 6.25 gives
    ''' 6.25.
    ''' </summary>
    Function kut_i_pravi_kut(ByVal kut1 As Double) As Double
        Dim kut_i_pravo_kut As Double
        kut_i_pravo_kut = kut1


        If kut_i_pravo_kut < 0.035 And kut_i_pravo_kut > -0.035 Then kut_i_pravo_kut = 0

        If kut_i_pravo_kut > 6.25318531 Then kut_i_pravo_kut = 0

        Return kut_i_pravo_kut

    End Function


End Module
