' Lets the user pick a block reference in the active drawing, reads up to 25 values stored on it
' as extended data under the application name ISSproracun1, and fills the frm_odvod form from them
' before showing it modally. The values are read by position into local status strings, and their
' decimal separator is rewritten to match the current culture. The first sixteen set the form's
' radio buttons, its number box and whether its group box is enabled. The regapp name is
' registered in the drawing within the same transaction if it is missing, and the picked block's
' id is kept in odabir_odvoda_id outside this method. Nothing is written to the block here, and
' the form is shown only after the transaction has been committed and closed.
Imports System.Net.Sockets
Imports Microsoft.VisualBasic.FileIO

Imports Autodesk.AutoCAD.Runtime
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors

Partial Friend Module Module1_n


    ''' <summary>
    ''' Each call starts from fresh locals, so the form's controls are driven only by the block
    ''' picked in this call.
    ''' </summary>
    Public Sub odabir_odvoda()
        ' The statusN slots hold the Nth XData value after the application name; "0" is what any
        ' slot keeps when the block carries fewer values.
        Dim status1 As String = "0"
        Dim status2 As String = "0"
        Dim status3 As String = "0"
        Dim status4 As String = "0"
        Dim status5 As String = "0"
        Dim status6 As String = "0"
        Dim status7 As String = "0"
        Dim status8 As String = "0"
        Dim status9 As String = "0"
        Dim status10 As String = "0"
        Dim status11 As String = "0"
        Dim status12 As String = "0"
        Dim status13 As String = "0"
        Dim status14 As String = "0"
        Dim status15 As String = "0"
        Dim status16 As String = "0"
        Dim status17 As String = "0"
        Dim status18 As String = "0"
        Dim status19 As String = "0"
        Dim status20 As String = "0"
        Dim status21 As String = "0"
        Dim status22 As String = "0"
        Dim status23 As String = "0"
        Dim status24 As String = "0"
        Dim status25 As String = "0"
        Dim acDoc As Document = AcadApp.DocumentManager.MdiActiveDocument

        Dim acCurDb As Database = acDoc.Database

        Dim acSSPrompt As PromptEntityOptions
        ' The prompt text is shown to the user in the drawing's own language and is left as it
        ' stands.
        acSSPrompt = New PromptEntityOptions(vbLf & "Oznacite objekat kojem zelite dodati odvod:")


        Dim acSSPReset


        Dim acEd3 As Editor = acDoc.Editor


        acSSPrompt.SetRejectMessage("Niste oznacili dobar objekat:" & vbCrLf)
        ' Passing True for exact matching together with the reject message means the pick loops
        ' until a block reference is chosen or the user cancels.
        acSSPrompt.AddAllowedClass(GetType(BlockReference), True)

        acSSPReset = acEd3.GetEntity(acSSPrompt)
        Dim objek As Object
        objek = acSSPReset.Status

        ' Only a successful pick opens the transaction and the dialog; Cancel and Error fall
        ' through to empty branches, so nothing happens.
        If objek = PromptStatus.OK Then
            Using acTrans1 As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim ent As Entity
                ' The entity is opened for write, although this method only reads its XData.
                ent = acSSPReset.ObjectId.GetObject(OpenMode.ForWrite)

                If TypeOf ent Is BlockReference Then

                    ' The id is stored outside this method so later code can find the same block
                    ' after the dialog closes.
                    odabir_odvoda_id = ent.ObjectId

                    Dim acRegAppTbl As RegAppTable
                    acRegAppTbl = acTrans1.GetObject(acCurDb.RegAppTableId, OpenMode.ForRead)

                    ' A regapp name must exist in the drawing before XData under that name can be
                    ' attached to any entity, so it is created here on first use.
                    If acRegAppTbl.Has("ISSproracun1") = False Then
                        ' The table was opened for read; UpgradeOpen switches it to write so the
                        ' new record can be added, and AddNewlyCreatedDBObject lets the
                        ' transaction own it.
                        acRegAppTbl.UpgradeOpen()
                        Dim acRegAppTblRec As RegAppTableRecord
                        acRegAppTblRec = New RegAppTableRecord()
                        acRegAppTblRec.Name = "ISSproracun1"
                        acRegAppTbl.Add(acRegAppTblRec)
                        acTrans1.AddNewlyCreatedDBObject(acRegAppTblRec, True)
                    End If

                    Dim tip_Xdat As ResultBuffer
                    tip_Xdat = ent.GetXDataForApplication("ISSproracun1")
                    ' A block without this data gets an outlet added: its record starts empty, so
                    ' every status stays "0".
                    If tip_Xdat Is Nothing Then
                        ' The new buffer holds only the 1001 application-name entry, so the loop
                        ' below sees just index 0 and fills no slot.
                        tip_Xdat = New ResultBuffer(New TypedValue(1001, "ISSproracun1"))
                    End If


                    Dim xdDataType As ResultBufferEnumerator
                    xdDataType = tip_Xdat.GetEnumerator
                    ' brojac starts at 0, and index 0 is always the 1001 application-name entry,
                    ' so the real values begin at index 1.
                    Dim brojac As Integer


                    ' Values are matched purely by position, for example XData of "ISSproracun1",
                    ' "0", "1" gives status1 = "0" and status2 = "1"; entries past index 25 are
                    ' read but ignored.
                    Do While xdDataType.MoveNext
                        Dim value As TypedValue
                        value = xdDataType.Current
                        If brojac = 1 Then
                            status1 = value.Value.ToString
                        End If

                        If brojac = 2 Then
                            status2 = value.Value.ToString
                        End If
                        If brojac = 3 Then
                            status3 = value.Value.ToString
                        End If
                        If brojac = 4 Then
                            status4 = value.Value.ToString
                        End If
                        If brojac = 5 Then
                            status5 = value.Value.ToString
                        End If
                        If brojac = 6 Then
                            status6 = value.Value.ToString
                        End If
                        If brojac = 7 Then
                            status7 = value.Value.ToString
                        End If
                        If brojac = 8 Then
                            status8 = value.Value.ToString
                        End If
                        If brojac = 9 Then
                            status9 = value.Value.ToString
                        End If
                        If brojac = 10 Then
                            status10 = value.Value.ToString
                        End If

                        If brojac = 11 Then
                            status11 = value.Value.ToString
                        End If

                        If brojac = 12 Then
                            status12 = value.Value.ToString
                        End If

                        If brojac = 13 Then
                            status13 = value.Value.ToString
                        End If

                        If brojac = 14 Then
                            status14 = value.Value.ToString
                        End If

                        If brojac = 15 Then
                            status15 = value.Value.ToString
                        End If

                        If brojac = 16 Then
                            status16 = value.Value.ToString
                        End If
                        If brojac = 17 Then
                            status17 = value.Value.ToString
                        End If

                        If brojac = 18 Then
                            status18 = value.Value.ToString
                        End If

                        If brojac = 19 Then
                            status19 = value.Value.ToString
                        End If

                        If brojac = 20 Then
                            status20 = value.Value.ToString
                        End If

                        If brojac = 21 Then
                            status21 = value.Value.ToString
                        End If

                        If brojac = 22 Then
                            status22 = value.Value.ToString
                        End If
                        If brojac = 23 Then
                            status23 = value.Value.ToString
                        End If
                        If brojac = 24 Then
                            status24 = value.Value.ToString
                        End If
                        If brojac = 25 Then
                            status25 = value.Value.ToString
                        End If


                        ' Incremented for every entry, whatever its type code, so every entry, not
                        ' only text ones, takes up one position.
                        brojac = brojac + 1
                    Loop
                    '-------------------------------------provera decimalnog separatora radi lakseg sabiranja u spreadsheet-u u slucaju da korisnik koristi zarez umesto tacke
                    Dim separator As Double
                    ' 0.6 formatted with the current culture yields "0.6" or "0,6", so its second
                    ' character reveals the decimal separator in use.
                    separator = 0.6
                    ' With a dot separator, commas are turned into dots: a stored "2,5" becomes
                    ' "2.5".
                    If Mid(separator.ToString, 2, 1) = "." Then
                        status1 = status1.Replace(",", ".")
                        status2 = status2.Replace(",", ".")
                        status3 = status3.Replace(",", ".")
                        status4 = status4.Replace(",", ".")
                        status5 = status5.Replace(",", ".")
                        status6 = status6.Replace(",", ".")
                        status7 = status7.Replace(",", ".")
                        status8 = status8.Replace(",", ".")
                        status9 = status9.Replace(",", ".")
                        status10 = status10.Replace(",", ".")
                        status11 = status11.Replace(",", ".")
                        status12 = status12.Replace(",", ".")
                        status13 = status13.Replace(",", ".")
                        status14 = status14.Replace(",", ".")
                        status15 = status15.Replace(",", ".")
                        status16 = status16.Replace(",", ".")
                        status17 = status17.Replace(",", ".")
                        status18 = status18.Replace(",", ".")
                        status19 = status19.Replace(",", ".")
                        status20 = status20.Replace(",", ".")
                        status21 = status21.Replace(",", ".")
                        status22 = status22.Replace(",", ".")
                        status23 = status23.Replace(",", ".")
                        status24 = status24.Replace(",", ".")
                        status25 = status25.Replace(",", ".")

                    End If

                    ' With a comma separator, the reverse applies: "2.5" becomes "2,5", so that
                    ' CDbl below, which parses with the current culture, reads it as 2.5.
                    If Mid(separator.ToString, 2, 1) = "," Then
                        status1 = status1.Replace(".", ",")
                        status2 = status2.Replace(".", ",")
                        status3 = status3.Replace(".", ",")
                        status4 = status4.Replace(".", ",")
                        status5 = status5.Replace(".", ",")
                        status6 = status6.Replace(".", ",")
                        status7 = status7.Replace(".", ",")
                        status8 = status8.Replace(".", ",")
                        status9 = status9.Replace(".", ",")
                        status10 = status10.Replace(".", ",")
                        status11 = status11.Replace(".", ",")
                        status12 = status12.Replace(".", ",")
                        status13 = status13.Replace(".", ",")
                        status14 = status14.Replace(".", ",")
                        status15 = status15.Replace(".", ",")
                        status16 = status16.Replace(".", ",")
                        status17 = status17.Replace(".", ",")
                        status18 = status18.Replace(".", ",")
                        status19 = status19.Replace(".", ",")
                        status20 = status20.Replace(".", ",")
                        status21 = status21.Replace(".", ",")
                        status22 = status22.Replace(".", ",")
                        status23 = status23.Replace(".", ",")
                        status24 = status24.Replace(".", ",")
                        status25 = status25.Replace(".", ",")

                    End If


                    ' Only the exact string "1" checks a button; any other value leaves it as it
                    ' was, and no button is ever unchecked here.
                    If status1 = "1" Then frm_odvod.RadioButton1.Checked = True
                    If status2 = "1" Then frm_odvod.RadioButton2.Checked = True
                    If status3 = "1" Then frm_odvod.RadioButton3.Checked = True
                    If status4 = "1" Then frm_odvod.RadioButton4.Checked = True
                    If status5 = "1" Then frm_odvod.RadioButton5.Checked = True
                    If status6 = "1" Then frm_odvod.RadioButton6.Checked = True
                    If status7 = "1" Then frm_odvod.RadioButton7.Checked = True
                    If status8 = "1" Then frm_odvod.RadioButton8.Checked = True
                    If status9 = "1" Then frm_odvod.RadioButton9.Checked = True
                    If status10 = "1" Then frm_odvod.RadioButton10.Checked = True
                    If status11 = "1" Then frm_odvod.RadioButton11.Checked = True
                    If status12 = "1" Then frm_odvod.RadioButton12.Checked = True
                    If status13 = "1" Then frm_odvod.RadioButton13.Checked = True
                    If status14 = "1" Then frm_odvod.RadioButton14.Checked = True
                    If status15 = "1" Then frm_odvod.RadioButton15.Checked = True
                    ' Slot 15 doubles as a switch: when set, slot 16 supplies the number and the
                    ' group box is enabled, otherwise the number is reset to 0 and the box
                    ' disabled.
                    If status15 = "1" Then
                        ' The parsed value is assigned to a Decimal property, so it must parse as
                        ' a number and fall within the control's Minimum and Maximum.
                        frm_odvod.NumericUpDown1.Value = CDbl(status16)
                        frm_odvod.GroupBox2.Enabled = True
                    Else
                        frm_odvod.NumericUpDown1.Value = 0
                        frm_odvod.GroupBox2.Enabled = False
                    End If


                    acRegAppTbl.Dispose()

                    ' Committing keeps a regapp record that was added above; the block itself is
                    ' not changed.
                    acTrans1.Commit()


                    acTrans1.Dispose()
                End If
            End Using
            ' The dialog is shown after the Using block has ended, so whatever the form does runs
            ' outside this transaction.
            AcadApp.ShowModalDialog(frm_odvod)

        ElseIf objek = PromptStatus.Cancel Then

        ElseIf objek = PromptStatus.Error Then

        End If

    End Sub

End Module
