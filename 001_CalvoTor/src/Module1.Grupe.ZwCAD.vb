' Lets the user pick a block reference in the active drawing, reads the values stored on it as
' ISSObjekt extended data, and hands them to a dialog. grupa1, grupa2 and text all follow the same
' path. Each prompts for a block, opens a transaction, registers the ISSObjekt application name if
' it is missing, copies the fifteen data values after the application name into locals, and
' converts their decimal separator to the one the current culture uses. The results go into the
' module-level podatakN_form6_c fields, and the block's id goes into grupa1_id. grupa1 and grupa2
' also accept only blocks whose twelfth value is one of a fixed set of type codes. Blocks without
' data, or with a rejected code, go to the matching ponovo_ routine instead, and each routine
' opens its dialog only after its transaction block has ended.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports Application = ZwSoft.ZwCAD.ApplicationServices.Application

Partial Public Module Module1

    ''' <summary>
    ''' Picks a block for grupa1 and accepts it only if its twelfth ISSObjekt value is one of nine
    ''' type codes, then shows a new Form6_g1 modally. The locals all start as "0", so a short
    ''' record still yields fifteen strings: with only eight data entries after the name, podatak9
    ''' through podatak15 stay "0".
    ''' </summary>
    Public Sub grupa1()
        Dim podatak1 As String = "0" : Dim podatak2 As String = "0" : Dim podatak3 As String = "0" : Dim podatak4 As String = "0" : Dim podatak5 As String = "0"
        Dim podatak6 As String = "0" : Dim podatak7 As String = "0" : Dim podatak8 As String = "0" : Dim podatak9 As String = "0" : Dim podatak10 As String = "0" : Dim podatak11 As String = "0" : Dim podatak12 As String = "0" : Dim podatak13 As String = "0" : Dim podatak14 As String = "0" : Dim podatak15 As String = "0"

        Dim ed1 As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = ed1.Database

        Dim pos As PromptEntityOptions = New PromptEntityOptions(vbLf & "Oznacite ISS objekat kojem zelite dodati odvod:")
        Dim ed As Editor = ed1.Editor
        ' The reject message is set before AddAllowedClass, which this API requires, and passing
        ' True limits the pick to BlockReference itself rather than classes derived from it.
        pos.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        pos.AddAllowedClass(GetType(BlockReference), True)
        ' rez and res are declared as Object, so Status and ObjectId are resolved by late binding
        ' at run time, and the comparisons with PromptStatus values below are late-bound too.
        Dim rez As Object = ed.GetEntity(pos)
        Dim res As Object = rez.status
        If (res = PromptStatus.OK) Then
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' ObjectId.GetObject opens the entity through the top transaction, which is why
                ' this call sits inside the Using block that started tr.
                Dim ent As Entity = rez.objectid.GetObject(OpenMode.ForRead)
                If TypeOf ent Is BlockReference Then
                    ' grupa1_id is a module-level field and is written before any validation, so
                    ' it already holds this block even when the method later leaves through
                    ' ponovo_grupa1.
                    grupa1_id = ent.ObjectId
                    ' The ISSObjekt name is registered only if the drawing lacks it. The table is
                    ' reopened for write only in that case, and the new record is added to the
                    ' transaction, so it persists only if the transaction commits.
                    Dim rt As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not rt.Has("ISSObjekt") Then
                        rt.UpgradeOpen()
                        Dim appTRec As New RegAppTableRecord()
                        appTRec.Name = "ISSObjekt"
                        rt.Add(appTRec)
                        tr.AddNewlyCreatedDBObject(appTRec, True)
                    End If

                    ' GetXDataForApplication gives Nothing when the block carries no data under
                    ' ISSObjekt, and that case is handled right below.
                    Dim rb As ResultBuffer = ent.GetXDataForApplication("ISSObjekt")
                    ' Disposing the transaction without Commit aborts it, so a registration added
                    ' just above is discarded. Control then passes to ponovo_grupa1, and this
                    ' method ends without showing the dialog.
                    If rb Is Nothing Then
                        rt.Dispose()
                        tr.Dispose()
                        ponovo_grupa1()
                        Exit Sub
                    End If

                    ' i starts at 0, so entry 0 is skipped; in this API that entry is the
                    ' application name itself. Entries 1 to 15 map to podatak1 to podatak15,
                    ' anything after the fifteenth is ignored, and every value becomes text
                    ' through ToString whatever its type code.
                    Dim i As Integer
                    For Each tv As TypedValue In rb
                        If (i = 1) Then
                            podatak1 = tv.Value.ToString
                        End If
                        If (i = 2) Then
                            podatak2 = tv.Value.ToString
                        End If
                        If (i = 3) Then
                            podatak3 = tv.Value.ToString
                        End If
                        If (i = 4) Then
                            podatak4 = tv.Value.ToString
                        End If
                        If (i = 5) Then
                            podatak5 = tv.Value.ToString
                        End If
                        If (i = 6) Then
                            podatak6 = tv.Value.ToString
                        End If
                        If (i = 7) Then
                            podatak7 = tv.Value.ToString
                        End If
                        If (i = 8) Then
                            podatak8 = tv.Value.ToString
                        End If
                        If (i = 9) Then
                            podatak9 = tv.Value.ToString
                        End If
                        If (i = 10) Then
                            podatak10 = tv.Value.ToString
                        End If
                        If (i = 11) Then
                            podatak11 = tv.Value.ToString
                        End If
                        If (i = 12) Then
                            podatak12 = tv.Value.ToString
                        End If
                        If (i = 13) Then
                            podatak13 = tv.Value.ToString
                        End If
                        If (i = 14) Then
                            podatak14 = tv.Value.ToString
                        End If
                        If (i = 15) Then
                            podatak15 = tv.Value.ToString
                        End If
                        i += 1
                    Next
                    ' Formatting 0.6 with the current culture yields "0.6" or "0,6", so the second
                    ' character shows which decimal separator that culture uses.
                    Dim d As Double = 0.6
                    ' Under a point culture every comma becomes a point, so a stored "2,5" reads
                    ' "2.5". The accepted type codes contain neither character, so a code such as
                    ' "ISSOe90_" passes through this step unchanged.
                    If Mid(d.ToString, 2, 1) = "." Then
                        podatak1 = podatak1.Replace(",", ".") : podatak2 = podatak2.Replace(",", ".") : podatak3 = podatak3.Replace(",", ".") : podatak4 = podatak4.Replace(",", ".") : podatak5 = podatak5.Replace(",", ".")
                        podatak6 = podatak6.Replace(",", ".") : podatak7 = podatak7.Replace(",", ".") : podatak8 = podatak8.Replace(",", ".") : podatak9 = podatak9.Replace(",", ".") : podatak10 = podatak10.Replace(",", ".")
                        podatak11 = podatak11.Replace(",", ".") : podatak12 = podatak12.Replace(",", ".") : podatak13 = podatak13.Replace(",", ".") : podatak14 = podatak14.Replace(",", ".") : podatak15 = podatak15.Replace(",", ".")
                    End If
                    ' Under a comma culture the reverse happens, and "2.5" becomes "2,5". With any
                    ' other separator neither branch runs, and the values keep their stored form.
                    If Mid(d.ToString, 2, 1) = "," Then
                        podatak1 = podatak1.Replace(".", ",") : podatak2 = podatak2.Replace(".", ",") : podatak3 = podatak3.Replace(".", ",") : podatak4 = podatak4.Replace(".", ",") : podatak5 = podatak5.Replace(".", ",")
                        podatak6 = podatak6.Replace(".", ",") : podatak7 = podatak7.Replace(".", ",") : podatak8 = podatak8.Replace(".", ",") : podatak9 = podatak9.Replace(".", ",") : podatak10 = podatak10.Replace(".", ",")
                        podatak11 = podatak11.Replace(".", ",") : podatak12 = podatak12.Replace(".", ",") : podatak13 = podatak13.Replace(".", ",") : podatak14 = podatak14.Replace(".", ",") : podatak15 = podatak15.Replace(".", ",")
                    End If
                    ' Only these nine codes are accepted. Any other twelfth value, including the
                    ' "0" default left by a record that is too short, aborts the transaction and
                    ' passes control to ponovo_grupa1.
                    If Not (podatak12 = "ISSOe90_" Or podatak12 = "ISSOe901_" Or podatak12 = "ISSOb90_" Or podatak12 = "ISSOb901_" Or podatak12 = "ISSOdiz_" Or podatak12 = "ISSOrt_" Or podatak12 = "ISSOb902_" Or podatak12 = "ISSOrg_" Or podatak12 = "ISSOrc1_") Then
                        ent.Dispose()
                        rt.Dispose()
                        tr.Dispose()
                        ponovo_grupa1()
                        Exit Sub
                    End If

                    ' Copying into module-level fields lets the values outlive this method's
                    ' locals. The fields are written before Form6_g1 is created below.
                    podatak1_form6_c = podatak1 : podatak2_form6_c = podatak2 : podatak3_form6_c = podatak3 : podatak4_form6_c = podatak4 : podatak5_form6_c = podatak5
                    podatak6_form6_c = podatak6 : podatak7_form6_c = podatak7 : podatak8_form6_c = podatak8 : podatak9_form6_c = podatak9 : podatak10_form6_c = podatak10
                    podatak11_form6_c = podatak11 : podatak12_form6_c = podatak12 : podatak13_form6_c = podatak13 : podatak14_form6_c = podatak14 : podatak15_form6_c = podatak15

                    rt.Dispose()

                    ' Commit keeps an ISSObjekt registration added above; the block itself was
                    ' opened only for read and is not changed.
                    tr.Commit()
                    tr.Dispose()
                End If
            End Using
            ' Runs once the Using block has ended, and only on the OK branch, so the early exits
            ' above never reach it. A cancelled or failed prompt falls into the empty branches
            ' below, and nothing happens.
            Application.ShowModalDialog(New Form6_g1)
        ElseIf (res = PromptStatus.Cancel) Then

        ElseIf (res = PromptStatus.Error) Then

        Else

        End If


    End Sub

    ''' <summary>
    ''' Runs the same flow as grupa1 with a narrower set of five accepted codes, ponovo_grupa2 as
    ''' the fallback and a new Form7_g2 as the dialog. It writes the same grupa1_id and
    ''' podatakN_form6_c fields, so whichever of the three routines ran last decides their contents.
    ''' </summary>
    Public Sub grupa2()
        Dim podatak1 As String = "0" : Dim podatak2 As String = "0" : Dim podatak3 As String = "0" : Dim podatak4 As String = "0" : Dim podatak5 As String = "0"
        Dim podatak6 As String = "0" : Dim podatak7 As String = "0" : Dim podatak8 As String = "0" : Dim podatak9 As String = "0" : Dim podatak10 As String = "0"
        Dim podatak11 As String = "0" : Dim podatak12 As String = "0" : Dim podatak13 As String = "0" : Dim podatak14 As String = "0" : Dim podatak15 As String = "0"

        Dim ed1 As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = ed1.Database

        Dim pos As PromptEntityOptions = New PromptEntityOptions(vbLf & "Oznacite objekat koji zelite postaviti kao vertikalnu grupu:")
        Dim ed As Editor = ed1.Editor
        pos.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        pos.AddAllowedClass(GetType(BlockReference), True)
        Dim rez As Object = ed.GetEntity(pos)
        Dim res As Object = rez.status
        If (res = PromptStatus.OK) Then
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ent As Entity = rez.objectid.GetObject(OpenMode.ForRead)
                If TypeOf ent Is BlockReference Then
                    ' This is the same grupa1_id field that grupa1 and text write, not a separate
                    ' one for this routine.
                    grupa1_id = ent.ObjectId
                    Dim rt As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not rt.Has("ISSObjekt") Then
                        rt.UpgradeOpen()
                        Dim appTRec As New RegAppTableRecord()
                        appTRec.Name = "ISSObjekt"
                        rt.Add(appTRec)
                        tr.AddNewlyCreatedDBObject(appTRec, True)
                    End If

                    Dim rb As ResultBuffer = ent.GetXDataForApplication("ISSObjekt")
                    ' As in grupa1, disposing tr without Commit drops any registration made above
                    ' before control passes to ponovo_grupa2.
                    If rb Is Nothing Then
                        rt.Dispose()
                        tr.Dispose()
                        ponovo_grupa2()
                        Exit Sub
                    End If

                    ' Entry 0, the application name, is skipped again, so the indices match
                    ' grupa1's: podatak12 here is the same data position that grupa1 checks.
                    Dim i As Integer
                    For Each tv As TypedValue In rb
                        If (i = 1) Then
                            podatak1 = tv.Value.ToString
                        End If
                        If (i = 2) Then
                            podatak2 = tv.Value.ToString
                        End If
                        If (i = 3) Then
                            podatak3 = tv.Value.ToString
                        End If
                        If (i = 4) Then
                            podatak4 = tv.Value.ToString
                        End If
                        If (i = 5) Then
                            podatak5 = tv.Value.ToString
                        End If
                        If (i = 6) Then
                            podatak6 = tv.Value.ToString
                        End If
                        If (i = 7) Then
                            podatak7 = tv.Value.ToString
                        End If
                        If (i = 8) Then
                            podatak8 = tv.Value.ToString
                        End If
                        If (i = 9) Then
                            podatak9 = tv.Value.ToString
                        End If
                        If (i = 10) Then
                            podatak10 = tv.Value.ToString
                        End If
                        If (i = 11) Then
                            podatak11 = tv.Value.ToString
                        End If
                        If (i = 12) Then
                            podatak12 = tv.Value.ToString
                        End If
                        If (i = 13) Then
                            podatak13 = tv.Value.ToString
                        End If
                        If (i = 14) Then
                            podatak14 = tv.Value.ToString
                        End If
                        If (i = 15) Then
                            podatak15 = tv.Value.ToString
                        End If
                        i += 1
                    Next
                    ' Uses the same separator detection as grupa1, so the values stored in the
                    ' fields do not depend on which routine read them.
                    Dim d As Double = 0.6
                    If Mid(d.ToString, 2, 1) = "." Then
                        podatak1 = podatak1.Replace(",", ".") : podatak2 = podatak2.Replace(",", ".") : podatak3 = podatak3.Replace(",", ".") : podatak4 = podatak4.Replace(",", ".") : podatak5 = podatak5.Replace(",", ".")
                        podatak6 = podatak6.Replace(",", ".") : podatak7 = podatak7.Replace(",", ".") : podatak8 = podatak8.Replace(",", ".") : podatak9 = podatak9.Replace(",", ".") : podatak10 = podatak10.Replace(",", ".")
                        podatak11 = podatak11.Replace(",", ".") : podatak12 = podatak12.Replace(",", ".") : podatak13 = podatak13.Replace(",", ".") : podatak14 = podatak14.Replace(",", ".") : podatak15 = podatak15.Replace(",", ".")
                    End If
                    If Mid(d.ToString, 2, 1) = "," Then
                        podatak1 = podatak1.Replace(".", ",") : podatak2 = podatak2.Replace(".", ",") : podatak3 = podatak3.Replace(".", ",") : podatak4 = podatak4.Replace(".", ",") : podatak5 = podatak5.Replace(".", ",")
                        podatak6 = podatak6.Replace(".", ",") : podatak7 = podatak7.Replace(".", ",") : podatak8 = podatak8.Replace(".", ",") : podatak9 = podatak9.Replace(".", ",") : podatak10 = podatak10.Replace(".", ",")
                        podatak11 = podatak11.Replace(".", ",") : podatak12 = podatak12.Replace(".", ",") : podatak13 = podatak13.Replace(".", ",") : podatak14 = podatak14.Replace(".", ",") : podatak15 = podatak15.Replace(".", ",")
                    End If
                    ' All five codes also appear in grupa1's list, so any block accepted here
                    ' passes grupa1's check too. The reverse does not hold: "ISSOe90_" passes
                    ' grupa1 but is rejected here.
                    If Not (podatak12 = "ISSOrc1_" Or podatak12 = "ISSOdiz_" Or podatak12 = "ISSOrt_" Or podatak12 = "ISSOb902_" Or podatak12 = "ISSOrg_") Then
                        ent.Dispose()
                        rt.Dispose()
                        tr.Dispose()
                        ponovo_grupa2()
                        Exit Sub
                    End If

                    ' The fields are filled before the commit and before Form7_g2 is created,
                    ' matching the order in grupa1.
                    podatak1_form6_c = podatak1 : podatak2_form6_c = podatak2 : podatak3_form6_c = podatak3 : podatak4_form6_c = podatak4 : podatak5_form6_c = podatak5
                    podatak6_form6_c = podatak6 : podatak7_form6_c = podatak7 : podatak8_form6_c = podatak8 : podatak9_form6_c = podatak9 : podatak10_form6_c = podatak10
                    podatak11_form6_c = podatak11 : podatak12_form6_c = podatak12 : podatak13_form6_c = podatak13 : podatak14_form6_c = podatak14 : podatak15_form6_c = podatak15

                    ' Unlike grupa1, this path leaves disposal of the transaction to the end of
                    ' the Using block after Commit.
                    tr.Commit()
                End If
            End Using
            ' Reached on the OK branch after the Using block, unless one of the early exits above
            ' returned first.
            Application.ShowModalDialog(New Form7_g2)
        ElseIf (res = PromptStatus.Cancel) Then

        ElseIf (res = PromptStatus.Error) Then

        Else

        End If


    End Sub
    ''' <summary>
    ''' Reads a block's ISSObjekt values like grupa1 and grupa2 but applies no type-code check, so
    ''' any block that carries ISSObjekt data is accepted. It then shows frm_P, which is passed as
    ''' it stands rather than created with New as the other two dialogs are.
    ''' </summary>
    Public Sub text()
        Dim podatak1 As String = "0" : Dim podatak2 As String = "0" : Dim podatak3 As String = "0" : Dim podatak4 As String = "0" : Dim podatak5 As String = "0"
        Dim podatak6 As String = "0" : Dim podatak7 As String = "0" : Dim podatak8 As String = "0" : Dim podatak9 As String = "0" : Dim podatak10 As String = "0"
        Dim podatak11 As String = "0" : Dim podatak12 As String = "0" : Dim podatak13 As String = "0" : Dim podatak14 As String = "0" : Dim podatak15 As String = "0"

        Dim ed1 As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = ed1.Database

        Dim pos As PromptEntityOptions = New PromptEntityOptions(vbLf & "Oznacite objekat:")
        Dim ed As Editor = ed1.Editor
        pos.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        pos.AddAllowedClass(GetType(BlockReference), True)
        Dim rez As Object = ed.GetEntity(pos)
        Dim res As Object = rez.status
        If (res = PromptStatus.OK) Then
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim ent As Entity = rez.objectid.GetObject(OpenMode.ForRead)
                If TypeOf ent Is BlockReference Then
                    ' text writes the shared grupa1_id as well, replacing whatever grupa1 or
                    ' grupa2 stored there.
                    grupa1_id = ent.ObjectId
                    Dim rt As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
                    If Not rt.Has("ISSObjekt") Then
                        rt.UpgradeOpen()
                        Dim appTRec As New RegAppTableRecord()
                        appTRec.Name = "ISSObjekt"
                        rt.Add(appTRec)
                        tr.AddNewlyCreatedDBObject(appTRec, True)
                    End If

                    Dim rb As ResultBuffer = ent.GetXDataForApplication("ISSObjekt")
                    ' A block without ISSObjekt data is the only case this routine rejects; the
                    ' transaction is aborted and control passes to ponovo_text.
                    If rb Is Nothing Then
                        rt.Dispose()
                        tr.Dispose()
                        ponovo_text()
                        Exit Sub
                    End If

                    Dim i As Integer
                    ' Uses the same index mapping as the other two routines, so entry 1 lands in
                    ' podatak1 and so on, and entries missing from a short record stay "0".
                    For Each tv As TypedValue In rb
                        If (i = 1) Then
                            podatak1 = tv.Value.ToString
                        End If
                        If (i = 2) Then
                            podatak2 = tv.Value.ToString
                        End If
                        If (i = 3) Then
                            podatak3 = tv.Value.ToString
                        End If
                        If (i = 4) Then
                            podatak4 = tv.Value.ToString
                        End If
                        If (i = 5) Then
                            podatak5 = tv.Value.ToString
                        End If
                        If (i = 6) Then
                            podatak6 = tv.Value.ToString
                        End If
                        If (i = 7) Then
                            podatak7 = tv.Value.ToString
                        End If
                        If (i = 8) Then
                            podatak8 = tv.Value.ToString
                        End If
                        If (i = 9) Then
                            podatak9 = tv.Value.ToString
                        End If
                        If (i = 10) Then
                            podatak10 = tv.Value.ToString
                        End If
                        If (i = 11) Then
                            podatak11 = tv.Value.ToString
                        End If
                        If (i = 12) Then
                            podatak12 = tv.Value.ToString
                        End If
                        If (i = 13) Then
                            podatak13 = tv.Value.ToString
                        End If
                        If (i = 14) Then
                            podatak14 = tv.Value.ToString
                        End If
                        If (i = 15) Then
                            podatak15 = tv.Value.ToString
                        End If
                        i += 1
                    Next
                    ' Applies the same culture-based separator conversion, e.g. "0,75" becomes
                    ' "0.75" under a point culture.
                    Dim d As Double = 0.6
                    If Mid(d.ToString, 2, 1) = "." Then
                        podatak1 = podatak1.Replace(",", ".") : podatak2 = podatak2.Replace(",", ".") : podatak3 = podatak3.Replace(",", ".") : podatak4 = podatak4.Replace(",", ".") : podatak5 = podatak5.Replace(",", ".")
                        podatak6 = podatak6.Replace(",", ".") : podatak7 = podatak7.Replace(",", ".") : podatak8 = podatak8.Replace(",", ".") : podatak9 = podatak9.Replace(",", ".") : podatak10 = podatak10.Replace(",", ".")
                        podatak11 = podatak11.Replace(",", ".") : podatak12 = podatak12.Replace(",", ".") : podatak13 = podatak13.Replace(",", ".") : podatak14 = podatak14.Replace(",", ".") : podatak15 = podatak15.Replace(",", ".")
                    End If
                    If Mid(d.ToString, 2, 1) = "," Then
                        podatak1 = podatak1.Replace(".", ",") : podatak2 = podatak2.Replace(".", ",") : podatak3 = podatak3.Replace(".", ",") : podatak4 = podatak4.Replace(".", ",") : podatak5 = podatak5.Replace(".", ",")
                        podatak6 = podatak6.Replace(".", ",") : podatak7 = podatak7.Replace(".", ",") : podatak8 = podatak8.Replace(".", ",") : podatak9 = podatak9.Replace(".", ",") : podatak10 = podatak10.Replace(".", ",")
                        podatak11 = podatak11.Replace(".", ",") : podatak12 = podatak12.Replace(".", ",") : podatak13 = podatak13.Replace(".", ",") : podatak14 = podatak14.Replace(".", ",") : podatak15 = podatak15.Replace(".", ",")
                    End If
                    ' With no filter between the separator step and this copy, an unknown code or
                    ' the "0" default in podatak12 reaches podatak12_form6_c unchanged.
                    podatak1_form6_c = podatak1 : podatak2_form6_c = podatak2 : podatak3_form6_c = podatak3 : podatak4_form6_c = podatak4 : podatak5_form6_c = podatak5
                    podatak6_form6_c = podatak6 : podatak7_form6_c = podatak7 : podatak8_form6_c = podatak8 : podatak9_form6_c = podatak9 : podatak10_form6_c = podatak10
                    podatak11_form6_c = podatak11 : podatak12_form6_c = podatak12 : podatak13_form6_c = podatak13 : podatak14_form6_c = podatak14 : podatak15_form6_c = podatak15

                    rt.Dispose()

                    ' Commit keeps an ISSObjekt registration added above; the block itself was
                    ' opened only for read.
                    tr.Commit()
                    tr.Dispose()
                End If
            End Using
            ' As in the other routines, the dialog opens only on the OK branch and after the Using
            ' block, so a cancelled or failed prompt does nothing.
            Application.ShowModalDialog(frm_P)
        ElseIf (res = PromptStatus.Cancel) Then

        ElseIf (res = PromptStatus.Error) Then

        Else

        End If


    End Sub
End Module
