' Adds or edits a level record that is stored as XData on hidden circles in model space, and keeps
' the palette's ListView in step with those records. The pick buttons hide the form and ask the
' editor for points. They round each point to three decimals and write it into frm_nivo's text
' boxes, sharing point variables and a completion flag with the boundary jig. The confirm button
' checks the fields and then takes one of two paths. It either creates the first record circle, or
' it appends to or replaces one entry in the semicolon-separated lists held by every ISScad_INFO
' circle. Novi_nivo_int selects add or edit, and ind_public selects the list position and palette
' row that an edit changes.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class Form_n1
    ''' <summary>
    ''' Picks the level's fixed point. The form is hidden while the user clicks in the drawing and
    ''' shown again on every exit path, so it never stays hidden after a pick.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim pt3_prva_tocka As Point3d
        Dim prs4 As PromptPointResult
        Dim pp4 As New PromptPointOptions("")


        ' Every operation here works on the document that is active when the button is pressed,
        ' not on a document stored when the form was opened.
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        'Enter na liniju komandi,selekcija elementa
        Me.Hide()
        ' A leading vbLf starts the prompt on a fresh command-line row.
        pp4.Message = vbLf & "Oznacite fiksnu tocku nivoa: "
        prs4 = acDoc.Editor.GetPoint(pp4)
        pt3_prva_tocka = prs4.Value
        ' The shared point is rounded and stored before the status is read, so it is overwritten
        ' even when the prompt is cancelled. Rounding keeps three decimals and drops Z: a click at
        ' (12.34567, 8.0004, 5) is stored as (12.346, 8, 0).
        pt3_fiksna_t_g_obuhvata = New Point3d(Math.Round(pt3_prva_tocka.X, 3), Math.Round(pt3_prva_tocka.Y, 3), 0)
        ' A status other than Cancel or OK matches neither branch and falls through to Show
        ' without filling any field.
        If prs4.Status = PromptStatus.Cancel Then
            Me.Show()
            Exit Sub
        ElseIf prs4.Status = PromptStatus.OK Then
            ' Doubles are written with the current culture's decimal separator. Button3_Click
            ' later normalizes them before it parses them.
            frm_nivo.TextBox8.Text = pt3_fiksna_t_g_obuhvata.X.ToString
            frm_nivo.TextBox9.Text = pt3_fiksna_t_g_obuhvata.Y.ToString
            frm_nivo.TextBox10.Text = pt3_fiksna_t_g_obuhvata.Z.ToString
        End If

        Me.Show()
    End Sub
    ''' <summary>
    ''' Picks the boundary rectangle. The first corner comes from a point prompt, and the opposite
    ''' corner comes from the jig through the shared pt3_druga_t_g_obuhvata.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pt3_prva_tocka As Point3d
        Dim prs4 As PromptPointResult
        Dim pp4 As New PromptPointOptions("")


        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database
        'Enter na liniju komandi,selekcija elementa
        Me.Hide()
        pp4.Message = vbLf & "Oznacite prvu tocku granice obuhvata : "
        prs4 = acDoc.Editor.GetPoint(pp4)
        pt3_prva_tocka = prs4.Value
        ' The first corner is rounded and stored before the status check, in the same way as the
        ' fixed point.
        pt3_prva_t_g_obuhvata = New Point3d(Math.Round(pt3_prva_tocka.X, 3), Math.Round(pt3_prva_tocka.Y, 3), 0)
        If prs4.Status = PromptStatus.Cancel Then
            Me.Show()
            Exit Sub
        ElseIf prs4.Status = PromptStatus.OK Then
            ' The flag is cleared before the jig runs, so a 1 left over from an earlier pick
            ' cannot count as a finished boundary. The corner fields are filled only when the flag
            ' reads 1 after StartJig returns.
            ident_g_obuhvata = 0
            Dim jig_granica_obuhvata_dialog As New jig_granica_obuhvata

            ' StartJig runs before any text box is touched. If the flag is still 0 afterwards,
            ' both corner field groups keep their previous values.
            jig_granica_obuhvata_dialog.StartJig()
            If ident_g_obuhvata = 1 Then

                frm_nivo.TextBox2.Text = pt3_prva_t_g_obuhvata.X.ToString
                frm_nivo.TextBox3.Text = pt3_prva_t_g_obuhvata.Y.ToString
                frm_nivo.TextBox4.Text = pt3_prva_t_g_obuhvata.Z.ToString

                ' The second corner is rounded here, not when it is picked: (20.12349, 7.5, 3)
                ' becomes (20.123, 7.5, 0), matching the first corner.
                pt3_druga_t_g_obuhvata = New Point3d(Math.Round(pt3_druga_t_g_obuhvata.X, 3), Math.Round(pt3_druga_t_g_obuhvata.Y, 3), 0)
                frm_nivo.TextBox5.Text = pt3_druga_t_g_obuhvata.X.ToString
                frm_nivo.TextBox6.Text = pt3_druga_t_g_obuhvata.Y.ToString
                frm_nivo.TextBox7.Text = pt3_druga_t_g_obuhvata.Z.ToString

            End If
        End If

        Me.Show()
    End Sub

    ''' <summary>
    ''' Closes the dialog by hiding it, so the instance and its field values remain for the next
    ''' Show.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Confirms the dialog. Novi_nivo_int = 1 adds a level and 0 edits the level at ind_public.
    ''' Every validation failure shows a message and returns with the form still visible.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Any runtime error below, such as CDbl failing on non-numeric text, jumps to
        ' greska_potvrde, which shows the error text and leaves the form open.
        On Error GoTo greska_potvrde
        ' The layer is created or checked before either branch, because the record circle is
        ' placed on it.
        kreiraj_lejer("ISScad_INFO", 111)
        ' Add path. The name, boundary and fixed-point fields must all be filled before any
        ' parsing starts.
        If Novi_nivo_int = 1 Then
            'add_novi_nivo
            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            If TextBox1.Text = "" Then
                MsgBox("Upisite naziv etaze!", , Naziv_aplikacije)
                Exit Sub
            ElseIf TextBox1.Text = "Nivo0" Then
                MsgBox("Etazu nesmijete nazvati Nivo0!", , Naziv_aplikacije)
                Exit Sub
            ElseIf TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Then
                MsgBox("Oznacite granicu obuhvata!", , Naziv_aplikacije)
                Exit Sub
            ElseIf TextBox8.Text = "" Or TextBox9.Text = "" Or TextBox10.Text = "" Then
                MsgBox("Oznacite fiksnu tocku nivoa!", , Naziv_aplikacije)
                Exit Sub
            End If
            Dim p1_x As String = TextBox2.Text
            Dim p1_y As String = TextBox3.Text
            Dim p1_z As String = TextBox4.Text
            Dim p2_x As String = TextBox5.Text
            Dim p2_y As String = TextBox6.Text
            Dim p2_z As String = TextBox7.Text
            Dim f_t_x As String = TextBox8.Text
            Dim f_t_y As String = TextBox9.Text
            Dim f_t_z As String = TextBox10.Text
            ' The height comes from the NumericUpDown's Decimal value, formatted with the current
            ' culture, so it goes through the same separator normalization as the text fields.
            Dim nivo_height As String = NumericUpDown1.Value.ToString

            ' The decimal separator is detected by formatting 0.6 in the current culture. The
            ' second character of "0.6" or "0,6" is the separator.
            Dim separator As Double = 0.6

            ' With a dot culture, every comma becomes a dot ("12,5" → "12.5"), so CDbl in that
            ' culture parses it. A separator other than dot or comma matches neither branch and
            ' leaves the text unchanged.
            If Mid(separator.ToString, 2, 1) = "." Then

                p1_x = p1_x.Replace(",", ".")
                p1_y = p1_y.Replace(",", ".")
                p1_z = p1_z.Replace(",", ".")
                p2_x = p2_x.Replace(",", ".")
                p2_y = p2_y.Replace(",", ".")
                p2_z = p2_z.Replace(",", ".")
                f_t_x = f_t_x.Replace(",", ".")
                f_t_y = f_t_y.Replace(",", ".")
                f_t_z = f_t_z.Replace(",", ".")
                nivo_height = nivo_height.Replace(",", ".")

            End If

            ' With a comma culture, the reverse happens: "12.5" → "12,5". Only one of the two
            ' branches can run, because both test the same character.
            If Mid(separator.ToString, 2, 1) = "," Then

                p1_x = p1_x.Replace(".", ",")
                p1_y = p1_y.Replace(".", ",")
                p1_z = p1_z.Replace(".", ",")
                p2_x = p2_x.Replace(".", ",")
                p2_y = p2_y.Replace(".", ",")
                p2_z = p2_z.Replace(".", ",")
                f_t_x = f_t_x.Replace(".", ",")
                f_t_y = f_t_y.Replace(".", ",")
                f_t_z = f_t_z.Replace(".", ",")
                nivo_height = nivo_height.Replace(".", ",")

            End If

            ' CDbl uses the current culture, which is why the separators were aligned first. The Z
            ' values are parsed too, so a non-numeric Z also reaches the error handler.
            Dim p_1_x As Double = CDbl(p1_x)
            Dim p_1_y As Double = CDbl(p1_y)
            Dim p_1_z As Double = CDbl(p1_z)
            Dim p_2_x As Double = CDbl(p2_x)
            Dim p_2_y As Double = CDbl(p2_y)
            Dim p_2_z As Double = CDbl(p2_z)
            Dim f_t_x_d As Double = CDbl(f_t_x)
            Dim f_t_y_d As Double = CDbl(f_t_y)
            Dim f_t_z_d As Double = CDbl(f_t_z)
            ' The corners may be picked in any order, so min and max are sorted per axis before
            ' the containment test.
            Dim max_x, min_x As Double
            If p_1_x < p_2_x Then
                max_x = p_2_x
                min_x = p_1_x
            Else
                max_x = p_1_x
                min_x = p_2_x
            End If
            ' The test is strict. With corners at x = 0 and x = 10, a fixed point at 5 passes, but
            ' one at 0 or 10 is rejected. The empty Then branch means only the failing case acts.
            If f_t_x_d > min_x And f_t_x_d < max_x Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If
            Dim max_y, min_y As Double
            If p_1_y < p_2_y Then
                max_y = p_2_y
                min_y = p_1_y
            Else
                max_y = p_1_y
                min_y = p_2_y
            End If
            If f_t_y_d > min_y And f_t_y_d < max_y Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If

            ' A palette holding only the placeholder row "Nivo0" means no level exists yet. That
            ' row is renamed in place, and a new record circle is created.
            If mypalleteWD.ListView1.Items.Count = 1 And mypalleteWD.ListView1.Items(0).SubItems(1).Text = "Nivo0" Then

                mypalleteWD.ListView1.Items(0).SubItems(1).Text = TextBox1.Text
                mypalleteWD.ListView1.Items(0).SubItems(2).Text = NumericUpDown1.Value.ToString

                ' The dialog runs outside a command, so the document is locked before the database
                ' is written. Both Using blocks dispose the lock and the transaction on every
                ' exit.
                Using acLckDoc As DocumentLock = acDoc.LockDocument()
                    Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                        ' Open the Block table for read
                        Dim acBlkTbl As BlockTable
                        ' Model space is opened for write because the record circle is appended to
                        ' it.
                        acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                        Dim acBlkTblRec As BlockTableRecord
                        acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                      OpenMode.ForWrite)


                        ' The application name must be registered in the RegAppTable before XData
                        ' under it can be attached. The table is upgraded to write only when the
                        ' name is missing.
                        Dim acRegAppTbl As RegAppTable
                        acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                        If acRegAppTbl.Has("ISScad_INFO") = False Then

                            acRegAppTbl.UpgradeOpen()
                            Dim acRegAppTblRec As New RegAppTableRecord
                            acRegAppTblRec.Name = "ISScad_INFO"
                            acRegAppTbl.Add(acRegAppTblRec)
                            acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                        End If

                        ' A circle acts as the data carrier. The later selection filter looks for
                        ' circles with ISScad_INFO XData, so the entity type here must stay Circle
                        ' for the other paths to find it.
                        Dim acPoint As New Circle()
                        acPoint.SetDatabaseDefaults(acCurDb)

                        ' Set the location of the new point
                        acPoint.Center = New Point3d(0, 0, 0)
                        acPoint.Radius = 2
                        ' The carrier is invisible and sits at the origin with radius 2, so it
                        ' does not show in the drawing.
                        acPoint.Visible = False


                        ' Set the layer for the circle
                        acPoint.Layer = "ISScad_INFO"
                        ' Add the new object to the block table record and the transaction
                        acBlkTblRec.AppendEntity(acPoint)
                        acTrans.AddNewlyCreatedDBObject(acPoint, True)

                        ' XData layout is fixed: 0 is the app name, then 1 name, 2 height, 3 and 4
                        ' first corner X and Y, 5 and 6 second corner X and Y, 7 and 8 fixed point
                        ' X and Y. The other paths read these slots by position.
                        Dim typedValues(15) As TypedValue

                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 0)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, TextBox1.Text), 1)

                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, nivo_height), 2)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p1_x), 3)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p1_y), 4)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p2_x), 5)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, p2_y), 6)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, f_t_x), 7)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, f_t_y), 8)

                        ' Slots 9 to 15 are filled with "0". Positional readers reach slot 8 at
                        ' most, so these keep the record at a fixed length.
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 9)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 10)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 11)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 12)

                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 14)
                        typedValues.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 15)


                        ' The XData is assigned after the circle has been added to the database
                        ' and after the app name is registered. Both must exist when XData is set.
                        Dim rb As New ResultBuffer(typedValues)

                        ' Assign the data to the entity
                        acPoint.XData = rb


                        ' Only Commit makes the circle and its XData permanent. Any error before
                        ' this point leaves the transaction uncommitted.
                        acTrans.Commit()
                        acTrans.Dispose()
                    End Using
                End Using
                'e_nivo
            Else
                ' A normal add appends a palette row whose first column is its index: with two
                ' rows (0 and 1), the new row is labelled "2". That index matches the new entry's
                ' position in each semicolon list.
                Dim ind_tr As Integer = mypalleteWD.ListView1.Items.Count
                Dim lv1 As System.Windows.Forms.ListViewItem = mypalleteWD.ListView1.Items.Add(ind_tr.ToString)
                lv1.SubItems.Add(TextBox1.Text)
                lv1.SubItems.Add(NumericUpDown1.Value.ToString)

                'add xdata nivo
                Using acLckDoc As DocumentLock = acDoc.LockDocument()
                    Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                        'selektuj sve krugove na svim layerima i postavi im xdata   
                        Dim acObjIdColl_circle As New ObjectIdCollection()
                        Dim acTypValAr_circle(1) As TypedValue
                        ' DxfCode.Start takes a comma-separated type list, and the group 1001
                        ' entry restricts the match to circles that carry ISScad_INFO XData.
                        acTypValAr_circle.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                        acTypValAr_circle.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)
                        Dim acSelFtr_circle As New SelectionFilter(acTypValAr_circle)
                        ' SelectAll searches the whole drawing without a prompt. If nothing
                        ' matches, the status is not OK, the palette row added above stays, and no
                        ' XData is written.
                        Dim acSSPrompt_circle As PromptSelectionResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(acSelFtr_circle)
                        ' Every record circle receives the same update, so all carriers keep
                        ' identical lists.
                        If acSSPrompt_circle.Status = PromptStatus.OK Then
                            Dim acSSet_circle As SelectionSet = acSSPrompt_circle.Value
                            acObjIdColl_circle = New ObjectIdCollection(acSSet_circle.GetObjectIds())
                            For Each id_circle In acObjIdColl_circle
                                Dim acEnt_circle As Entity = acTrans.GetObject(id_circle, OpenMode.ForRead)
                                ' The position counter follows the XData layout. Position 0 is the
                                ' app name, so reading starts at 1.
                                Dim ind_benedis As Integer = 0
                                Dim rBuff As ResultBuffer = acEnt_circle.GetXDataForApplication("ISScad_INFO")
                                ' A missing buffer ends the whole click. The transaction is
                                ' disposed without Commit, so changes already made to earlier
                                ' circles in this loop are discarded.
                                If rBuff Is Nothing Then
                                    acTrans.Dispose()
                                    Exit Sub
                                End If
                                Dim x_nivo As String = ""
                                Dim x_height As String = ""
                                Dim x_px1 As String = ""
                                Dim x_py1 As String = ""
                                Dim x_px2 As String = ""
                                Dim x_py2 As String = ""
                                Dim x_px_f As String = ""
                                Dim x_py_f As String = ""

                                ' Values are taken by position only. Slots past 8 are counted and
                                ' skipped.
                                For Each dataPoint As TypedValue In rBuff

                                    If ind_benedis = 1 Then
                                        x_nivo = dataPoint.Value.ToString
                                    End If
                                    If ind_benedis = 2 Then
                                        x_height = dataPoint.Value.ToString
                                    End If
                                    If ind_benedis = 3 Then
                                        x_px1 = dataPoint.Value.ToString
                                    End If
                                    If ind_benedis = 4 Then
                                        x_py1 = dataPoint.Value.ToString
                                    End If
                                    If ind_benedis = 5 Then
                                        x_px2 = dataPoint.Value.ToString
                                    End If
                                    If ind_benedis = 6 Then
                                        x_py2 = dataPoint.Value.ToString
                                    End If

                                    If ind_benedis = 7 Then
                                        x_px_f = dataPoint.Value.ToString
                                    End If
                                    If ind_benedis = 8 Then
                                        x_py_f = dataPoint.Value.ToString
                                    End If

                                    ind_benedis += 1
                                Next


                                ' The stored lists are normalized to the current culture's
                                ' separator, so entries written under another culture match the
                                ' new values about to be appended.
                                Dim separator11 As Double = 0.6

                                If Mid(separator11.ToString, 2, 1) = "." Then

                                    x_nivo = x_nivo.Replace(",", ".")
                                    x_height = x_height.Replace(",", ".")
                                    x_px1 = x_px1.Replace(",", ".")
                                    x_py1 = x_py1.Replace(",", ".")
                                    x_px2 = x_px2.Replace(",", ".")
                                    x_py2 = x_py2.Replace(",", ".")
                                    x_px_f = x_px_f.Replace(",", ".")
                                    x_py_f = x_py_f.Replace(",", ".")
                                End If

                                If Mid(separator11.ToString, 2, 1) = "," Then

                                    x_nivo = x_nivo.Replace(".", ",")
                                    x_height = x_height.Replace(".", ",")
                                    x_px1 = x_px1.Replace(".", ",")
                                    x_py1 = x_py1.Replace(".", ",")
                                    x_px2 = x_px2.Replace(".", ",")
                                    x_py2 = x_py2.Replace(".", ",")
                                    x_px_f = x_px_f.Replace(".", ",")
                                    x_py_f = x_py_f.Replace(".", ",")
                                End If

                                'promjena podataka

                                Dim acEnt_W As DBObject = acTrans.GetObject(acEnt_circle.ObjectId, OpenMode.ForWrite)

                                ' The RegAppTable check repeats inside the loop. It registers the
                                ' name only if it is missing, so later iterations leave the table
                                ' unchanged.
                                Dim acRegAppTbl As RegAppTable
                                acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                                If acRegAppTbl.Has("ISScad_INFO") = False Then

                                    acRegAppTbl.UpgradeOpen()
                                    Dim acRegAppTblRec As New RegAppTableRecord
                                    acRegAppTblRec.Name = "ISScad_INFO"
                                    acRegAppTbl.Add(acRegAppTblRec)
                                    acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                                End If
                                'data nivo
                                x_nivo = x_nivo & ";" & TextBox1.Text
                                'nivo height
                                x_height = x_height & ";" & nivo_height
                                'nivo p_1_x
                                x_px1 = x_px1 & ";" & p1_x
                                'nivo p_1_y
                                x_py1 = x_py1 & ";" & p1_y
                                'nivo p_2_x
                                x_px2 = x_px2 & ";" & p2_x
                                'nivo p_2_y
                                x_py2 = x_py2 & ";" & p2_y
                                'nivo f_t_x
                                x_px_f = x_px_f & ";" & f_t_x
                                x_py_f = x_py_f & ";" & f_t_y

                                ' By this point each list has one more entry: a name list "A;B"
                                ' with the new name "C" becomes "A;B;C". The rebuilt record keeps
                                ' the same 16-slot layout.
                                Dim typedValue2(15) As TypedValue

                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 0)

                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_nivo), 1)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_height), 2)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_px1), 3)

                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_py1), 4)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_px2), 5)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_py2), 6)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_px_f), 7)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_py_f), 8)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 9)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 10)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 11)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 12)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 14)
                                typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 15)

                                ' Assigning XData under ISScad_INFO replaces that application's
                                ' earlier data on the circle, so the record is updated, not
                                ' duplicated.
                                Dim rb2 As New ResultBuffer(typedValue2)

                                ' Assign the data to the entity
                                acEnt_W.XData = rb2


                            Next


                        End If


                        ' All circles are committed together, so a failure at any circle keeps
                        ' every carrier unchanged.
                        acTrans.Commit()
                        acTrans.Dispose()
                    End Using
                End Using

            End If

        End If

        If Novi_nivo_int = 0 Then
            'Edit nivo

            Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            ' Edit path. Validation, separator normalization, parsing and the bounds test match
            ' the add path, so a rejected edit changes neither the palette nor the drawing.
            Dim acCurDb As Database = acDoc.Database
            If TextBox1.Text = "" Then
                MsgBox("Upisite naziv etaze!", , Naziv_aplikacije)
                Exit Sub
            ElseIf TextBox1.Text = "Nivo0" Then
                MsgBox("Etazu nesmijete nazvati Nivo0!", , Naziv_aplikacije)
                Exit Sub
            ElseIf TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or TextBox7.Text = "" Then
                MsgBox("Oznacite granicu obuhvata!", , Naziv_aplikacije)
                Exit Sub
            ElseIf TextBox8.Text = "" Or TextBox9.Text = "" Or TextBox10.Text = "" Then
                MsgBox("Oznacite fiksnu tocku nivoa!", , Naziv_aplikacije)
                Exit Sub
            End If
            Dim p1_x As String = TextBox2.Text
            Dim p1_y As String = TextBox3.Text
            Dim p1_z As String = TextBox4.Text
            Dim p2_x As String = TextBox5.Text
            Dim p2_y As String = TextBox6.Text
            Dim p2_z As String = TextBox7.Text
            Dim f_t_x As String = TextBox8.Text
            Dim f_t_y As String = TextBox9.Text
            Dim f_t_z As String = TextBox10.Text
            ' The height keeps the culture's formatting, like the coordinates, before it is stored
            ' in the lists.
            Dim nivo_height As String = NumericUpDown1.Value.ToString

            ' The separator is detected the same way as in the add path, from how 0.6 is
            ' formatted.
            Dim separator As Double = 0.6

            If Mid(separator.ToString, 2, 1) = "." Then

                p1_x = p1_x.Replace(",", ".")
                p1_y = p1_y.Replace(",", ".")
                p1_z = p1_z.Replace(",", ".")
                p2_x = p2_x.Replace(",", ".")
                p2_y = p2_y.Replace(",", ".")
                p2_z = p2_z.Replace(",", ".")
                f_t_x = f_t_x.Replace(",", ".")
                f_t_y = f_t_y.Replace(",", ".")
                f_t_z = f_t_z.Replace(",", ".")
                nivo_height = nivo_height.Replace(",", ".")

            End If

            If Mid(separator.ToString, 2, 1) = "," Then

                p1_x = p1_x.Replace(".", ",")
                p1_y = p1_y.Replace(".", ",")
                p1_z = p1_z.Replace(".", ",")
                p2_x = p2_x.Replace(".", ",")
                p2_y = p2_y.Replace(".", ",")
                p2_z = p2_z.Replace(".", ",")
                f_t_x = f_t_x.Replace(".", ",")
                f_t_y = f_t_y.Replace(".", ",")
                f_t_z = f_t_z.Replace(".", ",")
                nivo_height = nivo_height.Replace(".", ",")

            End If

            ' Parsing fails through the error handler on non-numeric text, before the palette row
            ' is touched.
            Dim p_1_x As Double = CDbl(p1_x)
            Dim p_1_y As Double = CDbl(p1_y)
            Dim p_1_z As Double = CDbl(p1_z)
            Dim p_2_x As Double = CDbl(p2_x)
            Dim p_2_y As Double = CDbl(p2_y)
            Dim p_2_z As Double = CDbl(p2_z)
            Dim f_t_x_d As Double = CDbl(f_t_x)
            Dim f_t_y_d As Double = CDbl(f_t_y)
            Dim f_t_z_d As Double = CDbl(f_t_z)
            Dim max_x, min_x As Double
            If p_1_x < p_2_x Then
                max_x = p_2_x
                min_x = p_1_x
            Else
                max_x = p_1_x
                min_x = p_2_x
            End If
            ' The fixed point must lie strictly inside the boundary on X here and on Y below. A
            ' point on an edge is rejected.
            If f_t_x_d > min_x And f_t_x_d < max_x Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If
            Dim max_y, min_y As Double
            If p_1_y < p_2_y Then
                max_y = p_2_y
                min_y = p_1_y
            Else
                max_y = p_1_y
                min_y = p_2_y
            End If
            If f_t_y_d > min_y And f_t_y_d < max_y Then
            Else
                MsgBox("Fiksna tocka mora se nalaziti unutar granice obuhvata!", , Naziv_aplikacije)
                Exit Sub
            End If


            ' The palette row at ind_public is updated before the drawing. If the drawing update
            ' fails later, the row already shows the new values.
            mypalleteWD.ListView1.Items(ind_public).SubItems(1).Text = TextBox1.Text
            mypalleteWD.ListView1.Items(ind_public).SubItems(2).Text = NumericUpDown1.Value.ToString

            ' The document is locked because the dialog writes to the database from outside a
            ' command.
            Using acLckDoc As DocumentLock = acDoc.LockDocument()

                Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

                    'selektuj sve krugove na svim layerima i postavi im xdata   
                    Dim acObjIdColl_circle As New ObjectIdCollection()
                    Dim acTypValAr_circle(1) As TypedValue
                    ' The filter is the same as in the add path, so edits reach every circle that
                    ' the add path extended.
                    acTypValAr_circle.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                    acTypValAr_circle.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)
                    Dim acSelFtr_circle As New SelectionFilter(acTypValAr_circle)
                    Dim acSSPrompt_circle As PromptSelectionResult = Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(acSelFtr_circle)
                    If acSSPrompt_circle.Status = PromptStatus.OK Then
                        Dim acSSet_circle As SelectionSet = acSSPrompt_circle.Value
                        acObjIdColl_circle = New ObjectIdCollection(acSSet_circle.GetObjectIds())
                        ' Each carrier is rewritten with the same replacement, so all lists stay
                        ' aligned by position.
                        For Each id_circle In acObjIdColl_circle
                            Dim acEnt_circle As Entity = acTrans.GetObject(id_circle, OpenMode.ForRead)
                            Dim ind_benedis As Integer = 0
                            Dim rBuff As ResultBuffer = acEnt_circle.GetXDataForApplication("ISScad_INFO")
                            ' A circle without ISScad_INFO data ends the click without Commit,
                            ' which discards the changes already made to earlier circles.
                            If rBuff Is Nothing Then
                                acTrans.Dispose()
                                Exit Sub
                            End If
                            Dim x_nivo As String = ""
                            Dim x_height As String = ""
                            Dim x_px1 As String = ""
                            Dim x_py1 As String = ""
                            Dim x_px2 As String = ""
                            Dim x_py2 As String = ""
                            Dim x_px_f As String = ""
                            Dim x_py_f As String = ""

                            For Each dataPoint As TypedValue In rBuff

                                If ind_benedis = 1 Then
                                    x_nivo = dataPoint.Value.ToString
                                End If
                                If ind_benedis = 2 Then
                                    x_height = dataPoint.Value.ToString
                                End If
                                If ind_benedis = 3 Then
                                    x_px1 = dataPoint.Value.ToString
                                End If
                                If ind_benedis = 4 Then
                                    x_py1 = dataPoint.Value.ToString
                                End If
                                If ind_benedis = 5 Then
                                    x_px2 = dataPoint.Value.ToString
                                End If
                                If ind_benedis = 6 Then
                                    x_py2 = dataPoint.Value.ToString
                                End If

                                If ind_benedis = 7 Then
                                    x_px_f = dataPoint.Value.ToString
                                End If
                                If ind_benedis = 8 Then
                                    x_py_f = dataPoint.Value.ToString
                                End If

                                ind_benedis += 1
                            Next


                            ' Stored lists are normalized to the current separator before entries
                            ' are replaced, so unchanged entries match the new ones.
                            Dim separator11 As Double = 0.6

                            If Mid(separator11.ToString, 2, 1) = "." Then

                                x_nivo = x_nivo.Replace(",", ".")
                                x_height = x_height.Replace(",", ".")
                                x_px1 = x_px1.Replace(",", ".")
                                x_py1 = x_py1.Replace(",", ".")
                                x_px2 = x_px2.Replace(",", ".")
                                x_py2 = x_py2.Replace(",", ".")
                                x_px_f = x_px_f.Replace(",", ".")
                                x_py_f = x_py_f.Replace(",", ".")
                            End If

                            If Mid(separator11.ToString, 2, 1) = "," Then

                                x_nivo = x_nivo.Replace(".", ",")
                                x_height = x_height.Replace(".", ",")
                                x_px1 = x_px1.Replace(".", ",")
                                x_py1 = x_py1.Replace(".", ",")
                                x_px2 = x_px2.Replace(".", ",")
                                x_py2 = x_py2.Replace(".", ",")
                                x_px_f = x_px_f.Replace(".", ",")
                                x_py_f = x_py_f.Replace(".", ",")
                            End If

                            'promjena podataka

                            Dim acEnt_W As DBObject = acTrans.GetObject(acEnt_circle.ObjectId, OpenMode.ForWrite)

                            ' The app name is registered only if it is missing. It is registered
                            ' before XData is assigned below.
                            Dim acRegAppTbl As RegAppTable
                            acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)
                            If acRegAppTbl.Has("ISScad_INFO") = False Then

                                acRegAppTbl.UpgradeOpen()
                                Dim acRegAppTblRec As New RegAppTableRecord
                                acRegAppTblRec.Name = "ISScad_INFO"
                                acRegAppTbl.Add(acRegAppTblRec)
                                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)

                            End If
                            'data nivo
                            Dim mystring() As String
                            ' Position ind_public in each list must exist. It does when the
                            ' palette rows and the stored list entries were built together, one
                            ' entry per row. An index past the end throws, and the error handler
                            ' then reports it and nothing is committed.
                            mystring = x_nivo.Split(";")
                            ' One entry is replaced by position: "A;B;C" with ind_public = 1 and
                            ' the name "D" gives "A;D;C".
                            mystring(ind_public) = TextBox1.Text

                            ' Rejoining puts ";" only between entries. The first entry starts the
                            ' string, so no leading separator appears and the list length is
                            ' unchanged.
                            For ik = 0 To UBound(mystring)
                                If ik = 0 Then
                                    x_nivo = mystring(ik)
                                Else
                                    x_nivo = x_nivo & ";" & mystring(ik)
                                End If

                            Next
                            'nivo height
                            mystring = x_height.Split(";")
                            ' Each list is split, replaced at ind_public and rejoined in the same
                            ' way, so all eight lists keep the same length.
                            mystring(ind_public) = nivo_height

                            For ik = 0 To UBound(mystring)
                                If ik = 0 Then
                                    x_height = mystring(ik)
                                Else
                                    x_height = x_height & ";" & mystring(ik)
                                End If

                            Next
                            'nivo p_1_x
                            mystring = x_px1.Split(";")
                            ' First corner X, using the same split, replace and rejoin.
                            mystring(ind_public) = p1_x

                            For ik = 0 To UBound(mystring)
                                If ik = 0 Then
                                    x_px1 = mystring(ik)
                                Else
                                    x_px1 = x_px1 & ";" & mystring(ik)
                                End If

                            Next
                            'nivo p_1_y
                            mystring = x_py1.Split(";")
                            ' First corner Y, replaced at the same position.
                            mystring(ind_public) = p1_y

                            For ik = 0 To UBound(mystring)
                                If ik = 0 Then
                                    x_py1 = mystring(ik)
                                Else
                                    x_py1 = x_py1 & ";" & mystring(ik)
                                End If

                            Next
                            'nivo p_2_x
                            mystring = x_px2.Split(";")
                            ' Second corner X.
                            mystring(ind_public) = p2_x

                            For ik = 0 To UBound(mystring)
                                If ik = 0 Then
                                    x_px2 = mystring(ik)
                                Else
                                    x_px2 = x_px2 & ";" & mystring(ik)
                                End If

                            Next
                            'nivo p_2_y
                            mystring = x_py2.Split(";")
                            ' Second corner Y.
                            mystring(ind_public) = p2_y

                            For ik = 0 To UBound(mystring)
                                If ik = 0 Then
                                    x_py2 = mystring(ik)
                                Else
                                    x_py2 = x_py2 & ";" & mystring(ik)
                                End If

                            Next
                            'nivo f_t_x
                            mystring = x_px_f.Split(";")
                            ' Fixed point X.
                            mystring(ind_public) = f_t_x

                            For ik = 0 To UBound(mystring)
                                If ik = 0 Then
                                    x_px_f = mystring(ik)
                                Else
                                    x_px_f = x_px_f & ";" & mystring(ik)
                                End If

                            Next
                            ' Fixed point Y, the last list in slot order.
                            mystring = x_py_f.Split(";")
                            mystring(ind_public) = f_t_y

                            For ik = 0 To UBound(mystring)
                                If ik = 0 Then
                                    x_py_f = mystring(ik)
                                Else
                                    x_py_f = x_py_f & ";" & mystring(ik)
                                End If

                            Next

                            ' The record is rebuilt with the fixed 16-slot layout. Slots 9 to 15
                            ' are reset to "0".
                            Dim typedValue2(15) As TypedValue

                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 0)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_nivo), 1)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_height), 2)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_px1), 3)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_py1), 4)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_px2), 5)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_py2), 6)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_px_f), 7)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, x_py_f), 8)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 9)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 10)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 11)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 12)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 13)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 14)
                            typedValue2.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, "0"), 15)

                            ' Assigning the new buffer replaces the circle's earlier ISScad_INFO
                            ' data.
                            Dim rb2 As New ResultBuffer(typedValue2)

                            ' Assign the data to the entity
                            acEnt_W.XData = rb2
                        Next

                    End If

                    ' Commit makes all circle updates permanent together.
                    acTrans.Commit()
                    acTrans.Dispose()


                End Using

            End Using
        End If
        ' The form is hidden only after a successful save. Exit Sub keeps normal flow out of the
        ' error handler below.
        Me.Hide()
        Exit Sub
' This is reached only through On Error. The form stays visible so the user can correct the
' fields.
greska_potvrde:
        MsgBox(Err.Description, , Naziv_aplikacije)
    End Sub

    ''' <summary>
    ''' Restricts the level name to letters, digits, control keys such as Backspace, and underscore.
    ''' Every other key, including space, ';', '.' and ',', is rejected.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            ' These ten letters pass IsLetterOrDigit, so they are blocked here one by one. Other
            ' non-ASCII letters still pass.
            If e.KeyChar.ToString = "š" Or e.KeyChar.ToString = "đ" Or e.KeyChar.ToString = "č" Or e.KeyChar.ToString = "ć" Or e.KeyChar.ToString = "ž" Or e.KeyChar.ToString = "Š" Or e.KeyChar.ToString = "Đ" Or e.KeyChar.ToString = "Č" Or e.KeyChar.ToString = "Ć" Or e.KeyChar.ToString = "Ž" Then
                e.Handled = True
            Else
                e.Handled = False
            End If
        Else

            ' Underscore is the only non-alphanumeric character let through.
            If e.KeyChar.ToString = "_" Then
                e.Handled = False
            Else
                e.Handled = True
            End If


        End If
    End Sub

    ''' <summary>
    ''' Removes ';' that arrives by paste, which KeyPress does not catch. ';' separates the stored
    ''' lists, so a name containing it would add an extra entry. Setting Text raises this event
    ''' again, but no ';' remains, so it stops.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        If TextBox1.Text.Contains(";") Then TextBox1.Text = TextBox1.Text.Replace(";", "")
    End Sub

    Private Sub Form_n1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Shown fires only the first time the form is displayed, so the icons and centering are
    ''' applied once, not on each later Show after Hide.
    ''' </summary>
    Private Sub Form_n1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Icons are applied here and not in Load, through the shared resize helper, at the size 30
        ' given here.
        Button3.Image = ResizeImageForButton(My.Resources.potvrdi, Button3, 30)
        Button3.ImageAlign = ContentAlignment.MiddleCenter
        Button3.TextImageRelation = TextImageRelation.ImageBeforeText

        Button2.Image = ResizeImageForButton(My.Resources.zatvori, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText


        ' The form is centered on the monitor that holds the palette. Screens are matched by their
        ' string form.
        Dim exact_screen As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromControl(mypalleteWD)
        For Each s In System.Windows.Forms.Screen.AllScreens
            If s.ToString = exact_screen.ToString Then
                ' Manual start position is set so the Location assignment below decides the form's
                ' place on that screen.
                Me.StartPosition = FormStartPosition.Manual
                ' Offsets are taken inside WorkingArea and added to WorkingArea.Location. On a
                ' 1920×1040 work area with a 962×511 form, x = 479 and y = 264. Converting the
                ' Double to Integer rounds half values to even.
                Dim y_middle As Integer = (s.WorkingArea.Height / 2) - (Me.Height / 2)
                Dim x_middle As Integer = (s.WorkingArea.Width / 2) - (Me.Width / 2)

                Me.Location = (s.WorkingArea.Location + New Point(x_middle, y_middle))
                Exit For
            End If
        Next
        ' Removing the control box leaves the buttons as the only way to close the dialog, and
        ' both close it by hiding it.
        Me.ControlBox = False
    End Sub
End Class
