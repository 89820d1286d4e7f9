' Runs the floor list and tool buttons of a palette inside AutoCAD. Most buttons cancel any
' running command and queue a named command on the active drawing. Several of them first record,
' under HKEY_CURRENT_USER\Software\ESSmonitor, the device name of the monitor that shows
' mypalleteWD. The floor buttons read and rewrite semicolon-separated lists stored as ISScad_INFO
' extended data on circles, using the selected ListView1 row index as the position in every list.
' They open frm_nivo in add or edit mode through Novi_nivo_int. The shared flag alat_int lets each
' button's MouseMove write its tool name into Label1 once, until the mouse passes over GroupBox2
' or the palette background again.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CalvoTor.ISSdllv17
Imports Microsoft.Win32
Partial Public Class Paleta1
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Buttons 11 to 18 each store the monitor, move focus to the drawing, cancel the active
    ''' command and queue their own command name. Under On Error Resume Next a failing step is
    ''' skipped and the later steps still run, so a failed registry write does not stop the command
    ''' from being queued. With no active document, the SendStringToExecute calls fail silently.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button11.Click
        On Error Resume Next

        ' Screen.FromControl returns the display holding the largest part of mypalleteWD, so the
        ' stored name follows wherever the palette currently sits.
        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        ' The key is written before the command is queued, and a queued command only runs after
        ' this handler returns, so the new value is already in the registry by then.
        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)

        ' After the click, keyboard focus is still on the palette; moving it to the drawing view
        ' lets the queued strings reach the command line.
        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        ' Two Escape characters cancel a command still in progress, including one nested inside
        ' another, before the new name is sent.
        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        ' The trailing space submits the command name like Enter; the True argument activates the
        ' document and the last False keeps the string from being echoed.
        Doc.SendStringToExecute("ISSOBJEKTO ", True, False, False)
    End Sub

    Private Sub Button12_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button12.Click
        On Error Resume Next

        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)

        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        ' Same sequence as Button11; only the queued command name differs here and in Buttons 13
        ' to 18.
        Doc.SendStringToExecute("ISSODVODO ", True, False, False)
    End Sub

    Private Sub Button13_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button13.Click
        On Error Resume Next

        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)
        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSVGRUPAO ", True, False, False)
    End Sub

    Private Sub Button14_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button14.Click
        On Error Resume Next
        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)
        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSPROPERTIESO ", True, False, False)
    End Sub

    Private Sub Button15_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button15.Click
        On Error Resume Next

        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)

        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSSHEMAO ", True, False, False)
    End Sub

    Private Sub Button16_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button16.Click
        On Error Resume Next

        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)

        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSODABIRO ", True, False, False)
    End Sub

    Private Sub Button17_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button17.Click
        On Error Resume Next

        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)

        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSBROJACO ", True, False, False)
    End Sub

    Private Sub Button18_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button18.Click
        On Error Resume Next
        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)

        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSBROJACSANO ", True, False, False)
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' Form_n1 adds a floor when Novi_nivo_int is 1. It hides itself while points are picked,
        ' so it is shown modeless.
        Novi_nivo_int = 1
        ' All ten fields are cleared so that values left by an earlier edit (Button2) do not show
        ' up in a new floor.
        frm_nivo.TextBox1.Text = ""
        frm_nivo.TextBox2.Text = ""
        frm_nivo.TextBox3.Text = ""
        frm_nivo.TextBox4.Text = ""
        frm_nivo.TextBox5.Text = ""
        frm_nivo.TextBox6.Text = ""
        frm_nivo.TextBox7.Text = ""
        frm_nivo.TextBox8.Text = ""
        frm_nivo.TextBox9.Text = ""
        frm_nivo.TextBox10.Text = ""
        ' The dialog is modeless, so this handler returns at once and the palette stays usable
        ' while the form is open.
        Application.ShowModelessDialog(frm_nivo)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        On Error Resume Next
        ' The error number is reset so the check below reflects only the selection lookup;
        ' SelectedItems(0) raises when no row is selected.
        Err.Number = 0
        ind_public = ListView1.SelectedItems(0).Index
        If Err.Number <> 0 Then
            MsgBox("Označite etazu u izborniku prije pritiska na alat!", , Naziv_aplikacije)
            Exit Sub
        End If
        ' Form_n1 edits the floor at ind_public when Novi_nivo_int is 0. Its fields are filled
        ' from the palette row and from position ind_public of the ISScad_INFO lists.
        Novi_nivo_int = 0
        ' Column 1 of the row goes to TextBox1 and column 2 to NumericUpDown1; CDec raises on
        ' non-numeric text, and On Error Resume Next then skips that assignment.
        frm_nivo.TextBox1.Text = ListView1.Items(ind_public).SubItems(1).Text
        frm_nivo.NumericUpDown1.Value = CDec(ListView1.Items(ind_public).SubItems(2).Text)

        Dim docum As Document = Application.DocumentManager.MdiActiveDocument
        ' The document is locked because the handler runs from a modeless palette, outside any
        ' command context.
        Using docum.LockDocument()
            Using tr As Transaction = docum.Database.TransactionManager.StartTransaction()
                Dim oTValue(1) As TypedValue
                oTValue.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                oTValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)
                ' The filter matches only circles that carry ISScad_INFO extended data; the
                ' trailing comma in "Circle," is part of the type list the filter accepts.
                Dim oPSR As EditorInput.PromptSelectionResult = docum.Editor.SelectAll(New EditorInput.SelectionFilter(oTValue))
                If oPSR.Status = EditorInput.PromptStatus.OK Then
                    ' Only the first matching circle is read, so the lists on that circle are
                    ' taken as the floor data.
                    Dim oEnt As Entity = tr.GetObject(oPSR.Value.GetObjectIds()(0), OpenMode.ForRead)
                    ' Element 0 of the array is the application name entry, so the data lists
                    ' start at index 1.
                    Dim polja() As TypedValue = oEnt.GetXDataForApplication("ISScad_INFO").AsArray()
                    ' Each list holds one value per floor in palette order; for example, with
                    ' polja(3) = "0;300;600" and ind_public = 1, TextBox2 gets "300". If a list is
                    ' shorter, the indexing error is skipped and the box keeps its old text.
                    frm_nivo.TextBox2.Text = polja(3).Value.ToString.Split(";")(ind_public)
                    frm_nivo.TextBox3.Text = polja(4).Value.ToString.Split(";")(ind_public)
                    ' TextBox4, TextBox7 and TextBox10 are not stored in these lists and always
                    ' start at "0" when editing.
                    frm_nivo.TextBox4.Text = "0"
                    frm_nivo.TextBox5.Text = polja(5).Value.ToString.Split(";")(ind_public)
                    frm_nivo.TextBox6.Text = polja(6).Value.ToString.Split(";")(ind_public)
                    frm_nivo.TextBox7.Text = "0"
                    frm_nivo.TextBox8.Text = polja(7).Value.ToString.Split(";")(ind_public)
                    frm_nivo.TextBox9.Text = polja(8).Value.ToString.Split(";")(ind_public)
                    frm_nivo.TextBox10.Text = "0"
                End If
                ' Nothing was changed, but committing ends the read-only transaction the normal
                ' way instead of aborting it.
                tr.Commit()
            End Using
        End Using
        Application.ShowModelessDialog(frm_nivo)
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        ISSCADCOM3()
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        ISSCADCOM4()
    End Sub

    ''' <summary>
    ''' Removes the selected floor from every ISScad_INFO list. The circle goes with the last floor,
    ''' so the palette falls back to Nivo0.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        On Error Resume Next
        Err.Number = 0
        Dim INDEX As Integer = ListView1.SelectedItems(0).Index
        If Err.Number <> 0 Then
            MsgBox("Označite etazu u izborniku prije pritiska na alat!", , Naziv_aplikacije)
            Exit Sub
        End If
        ' From here on errors are no longer ignored, so a failure inside the transaction leaves it
        ' uncommitted and its disposal discards every change.
        On Error GoTo 0

        Dim docum As Document = Application.DocumentManager.MdiActiveDocument
        Using docum.LockDocument()
            Using tr As Transaction = docum.Database.TransactionManager.StartTransaction()
                Dim oTValue(1) As TypedValue
                oTValue.SetValue(New TypedValue(DxfCode.Start, "Circle,"), 0)
                oTValue.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISScad_INFO"), 1)
                Dim oPSR As EditorInput.PromptSelectionResult = docum.Editor.SelectAll(New EditorInput.SelectionFilter(oTValue))
                If oPSR.Status = EditorInput.PromptStatus.OK Then
                    For Each oID As ObjectId In oPSR.Value.GetObjectIds()
                        ' Every matching circle is opened for write, so all copies of the floor
                        ' data lose the same index.
                        Dim oEnt As Entity = tr.GetObject(oID, OpenMode.ForWrite)
                        Dim polja() As TypedValue = oEnt.GetXDataForApplication("ISScad_INFO").AsArray()
                        ' A circle whose list in field 1 has one entry holds only the floor being
                        ' deleted, so the whole circle is erased rather than left with empty
                        ' lists.
                        If polja(1).Value.ToString.Split(";").Length < 2 Then
                            oEnt.Erase()
                        Else
                            ' Fields 1 to 8 are all indexed per floor; each one must have an entry
                            ' at INDEX, or RemoveAt raises and, with errors no longer ignored, the
                            ' whole deletion is rolled back.
                            For i As Integer = 1 To 8
                                Dim niz As New List(Of String)(polja(i).Value.ToString.Split(";"))
                                ' For example, with "A;B;C" and INDEX = 1 the list becomes "A;C",
                                ' so every later floor moves down one position in all eight fields
                                ' at once.
                                niz.RemoveAt(INDEX)
                                polja(i) = New TypedValue(DxfCode.ExtendedDataAsciiString, String.Join(";", niz))
                            Next
                            ' polja still starts with the application name, so assigning it
                            ' replaces this application's extended data on the circle with the
                            ' shortened lists.
                            oEnt.XData = New ResultBuffer(polja)
                        End If
                    Next
                End If
                tr.Commit()
            End Using
        End Using
        ' Runs after the transaction is committed and disposed, so the palette is refilled from
        ' the changed drawing.
        Ispuni_Listview()
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        Ispuni_Listview()
    End Sub

    ''' <summary>
    ''' Buttons 7 to 10 start CalvoTor's registration, material, line and pipe commands the way
    ''' Buttons 11 to 18 start theirs.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click, Button8.Click, Button9.Click, Button10.Click
        On Error Resume Next

        Dim monitor As Screen = Screen.FromControl(mypalleteWD)

        Dim monitorName As String = monitor.DeviceName.ToString

        Registry.SetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", monitorName)

        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        ' One handler serves four buttons; the clicked button is told apart by reference
        ' comparison with sender.
        If sender Is Button7 Then Doc.SendStringToExecute("ISSREGO ", True, False, False)
        If sender Is Button8 Then Doc.SendStringToExecute("ISSMATERIJALO ", True, False, False)
        If sender Is Button9 Then Doc.SendStringToExecute("ISSLINIJAO ", True, False, False)
        If sender Is Button10 Then Doc.SendStringToExecute("ISSCIJEVO ", True, False, False)
    End Sub

    ''' <summary>
    ''' Buttons 19 to 24 start the label, copy, copy-to-floors, move and erase commands.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button19.Click, Button20.Click, Button21.Click, Button22.Click, Button23.Click, Button24.Click
        ' Unlike Buttons 11 to 18, this handler writes no monitor value and checks for a missing
        ' document before queueing anything.
        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        ' The order of these tests does not matter, since sender matches exactly one button.
        If sender Is Button19 Then Doc.SendStringToExecute("ISSCADCOM14 ", True, False, False)
        If sender Is Button20 Then Doc.SendStringToExecute("ISSCADCOM15 ", True, False, False)
        If sender Is Button23 Then Doc.SendStringToExecute("ISSCADCOM17 ", True, False, False)
        If sender Is Button24 Then Doc.SendStringToExecute("ISSCADCOM18 ", True, False, False)
        If sender Is Button21 Then Doc.SendStringToExecute("ISSCADCOM19 ", True, False, False)
        If sender Is Button22 Then Doc.SendStringToExecute("ISSCADCOM20 ", True, False, False)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub Paleta1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Letters, digits and control keys such as Backspace pass, except the ten listed diacritic
        ' letters, which are rejected. Among all other characters only "_" and "-" pass: "a" and
        ' "-" are accepted, while "č" and a space are dropped.
        If Char.IsLetterOrDigit(e.KeyChar) Or Char.IsControl(e.KeyChar) Then
            If e.KeyChar.ToString = "š" Or e.KeyChar.ToString = "đ" Or e.KeyChar.ToString = "č" Or e.KeyChar.ToString = "ć" Or e.KeyChar.ToString = "ž" _
            Or e.KeyChar.ToString = "Š" Or e.KeyChar.ToString = "Đ" Or e.KeyChar.ToString = "Č" Or e.KeyChar.ToString = "Ć" Or e.KeyChar.ToString = "Ž" Then
                e.Handled = True
            Else
                e.Handled = False
            End If
        Else
            If e.KeyChar.ToString = "_" Or e.KeyChar.ToString = "-" Then
                e.Handled = False
            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TextBox1.TextChanged
    End Sub


    Private Sub Button25_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button25.Click
        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSOPRORACUNA ", True, False, False)
    End Sub

    Private Sub Button31_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button31.Click
        Utils.SetFocusToDwgView()
        ' Using disposes the form once the modal dialog closes, so each click builds a fresh
        ' instance.
        Using frm As New Form1_KOEFICJENTI
            Application.ShowModalDialog(frm)
        End Using
    End Sub

    Private Sub Button26_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button26.Click
        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSODODVOD ", True, False, False)
    End Sub

    Private Sub Button30_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button30.Click
        Utils.SetFocusToDwgView()
        ' Button30 opens Form_din with tip_proracuna_1 = 0 and Button32 opens it with 1; the flag
        ' is set before the form is created.
        tip_proracuna_1 = 0

        Using frm As New Form_din
            Application.ShowModalDialog(frm)
        End Using
    End Sub

    Private Sub Button27_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button27.Click

        Utils.SetFocusToDwgView()
        ' "PVC" is the fallback, kept whenever ocitaj_materijal raises; otherwise its return value
        ' replaces it.
        Mat_kan = "PVC"
        On Error Resume Next
        Dim ret1 As String = ocitaj_materijal()

        If Err.Number <> 0 Then
            Err.Number = 0
        Else

            Mat_kan = ret1
        End If

        ' On Error Resume Next is still in force here, so with no active document the command
        ' calls fail silently instead of raising.
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)

        Doc.SendStringToExecute("ISSPRORACUNQ ", True, False, False)
    End Sub

    Private Sub RadioButton4_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton4.CheckedChanged

        ' CheckedChanged also fires when this radio button is cleared, so the value can be reset
        ' on deselection as well as on selection.
        Mat_kan = "PVC"
        On Error Resume Next
        Dim ret1 As String = ocitaj_materijal()
        If Err.Number <> 0 Then
            Err.Number = 0
        Else

            Mat_kan = ret1
        End If
        ' Only the three known material names set a value; any other name returned by
        ' ocitaj_materijal leaves NumericUpDown1 unchanged.
        If Mat_kan = "PVC" Then NumericUpDown1.Value = 110
        If Mat_kan = "As" Then NumericUpDown1.Value = 100
        If Mat_kan = "SML" Then NumericUpDown1.Value = 100
    End Sub

    Private Sub RadioButton5_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton5.CheckedChanged

        Mat_kan = "PVC"
        On Error Resume Next
        Dim ret1 As String = ocitaj_materijal()
        If Err.Number <> 0 Then
            Err.Number = 0
        Else

            Mat_kan = ret1
        End If
        ' Same material lookup as RadioButton4, with its own set of values.
        If Mat_kan = "PVC" Then NumericUpDown1.Value = 50
        If Mat_kan = "As" Then NumericUpDown1.Value = 56
        If Mat_kan = "SML" Then NumericUpDown1.Value = 50
    End Sub

    Private Sub RadioButton6_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton6.CheckedChanged

        Mat_kan = "PVC"
        On Error Resume Next
        Dim ret1 As String = ocitaj_materijal()
        If Err.Number <> 0 Then
            Err.Number = 0
        Else

            Mat_kan = ret1
        End If
        ' Same material lookup as RadioButton4, with its own set of values.
        If Mat_kan = "PVC" Then NumericUpDown1.Value = 160
        If Mat_kan = "As" Then NumericUpDown1.Value = 150
        If Mat_kan = "SML" Then NumericUpDown1.Value = 150
    End Sub

    Private Sub Button29_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button29.Click

        Utils.SetFocusToDwgView()
        Dim Doc As Document = Application.DocumentManager.MdiActiveDocument
        If Doc Is Nothing Then Exit Sub

        Doc.SendStringToExecute(Chr(27) & Chr(27), True, False, False)
        Doc.SendStringToExecute("ISSISPISPRORACUNA ", True, False, False)
    End Sub

    Private Sub NumericUpDown2_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NumericUpDown2.ValueChanged
        ' With RadioButton1 selected the value is pinned to 50; assigning Value inside
        ' ValueChanged raises the event again, but 50 then passes unchanged, so the recursion
        ' ends.
        If RadioButton1.Checked = True Then
            If NumericUpDown2.Value <> 50 Then NumericUpDown2.Value = 50
        End If

        If RadioButton3.Checked = True Then

            ' With RadioButton3 selected the value snaps to 50, 70 or 100. One step up from 50
            ' gives 51, which jumps to 70, and one step down from 70 gives 69, which returns to
            ' 50. Anything from 52 to 68, or below 50, becomes 50.
            If NumericUpDown2.Value > 51 And NumericUpDown2.Value < 69 Then NumericUpDown2.Value = 50
            If NumericUpDown2.Value = 51 Then NumericUpDown2.Value = 70
            If NumericUpDown2.Value = 69 Then NumericUpDown2.Value = 50
            If NumericUpDown2.Value < 50 Then NumericUpDown2.Value = 50


            ' The second band works the same way: 71 jumps to 100, 99 falls back to 70, and 72 to
            ' 98 becomes 70. Values above 100 are not touched, and 70 set by the first band passes
            ' through this band unchanged.
            If NumericUpDown2.Value > 71 And NumericUpDown2.Value < 99 Then NumericUpDown2.Value = 70
            If NumericUpDown2.Value = 71 Then NumericUpDown2.Value = 100
            If NumericUpDown2.Value = 99 Then NumericUpDown2.Value = 70

        End If
    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked = True Then
            If NumericUpDown2.Value <> 50 Then NumericUpDown2.Value = 50
        End If
    End Sub

    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton3.CheckedChanged
        If RadioButton3.Checked = True Then

            ' The same snapping as in NumericUpDown2_ValueChanged is applied at once when
            ' RadioButton3 becomes selected, so an older value is forced onto a step.
            If NumericUpDown2.Value > 51 And NumericUpDown2.Value < 69 Then NumericUpDown2.Value = 50
            If NumericUpDown2.Value = 51 Then NumericUpDown2.Value = 70
            If NumericUpDown2.Value = 69 Then NumericUpDown2.Value = 50
            If NumericUpDown2.Value < 50 Then NumericUpDown2.Value = 50


            If NumericUpDown2.Value > 71 And NumericUpDown2.Value < 99 Then NumericUpDown2.Value = 70
            If NumericUpDown2.Value = 71 Then NumericUpDown2.Value = 100
            If NumericUpDown2.Value = 99 Then NumericUpDown2.Value = 70

        End If
    End Sub

    Private Sub Button1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button1.MouseMove
        ' alat_int works as a latch: the first move over the button writes its name and clears the
        ' flag. Later moves, even over another button, change nothing until GroupBox2 or the
        ' palette background sets the flag back to 1.
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Dodaj etažu"
            alat_int = 0
        End If
    End Sub

    Private Sub Button2_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button2.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izmjeni podatke etaže"
            alat_int = 0
        End If
    End Sub

    Private Sub Button3_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button3.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izmakni etažu prema gore"
            alat_int = 0
        End If
    End Sub

    Private Sub Button4_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button4.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izmakni etažu prema dolje"
            alat_int = 0
        End If
    End Sub

    Private Sub Button4_ParentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.ParentChanged

    End Sub

    Private Sub Button5_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button5.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Obriši etažu"
            alat_int = 0
        End If
    End Sub

    Private Sub Button6_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button6.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Osvježi sve"
            alat_int = 0
        End If
    End Sub

    Private Sub Button7_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button7.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Serijski broj aplikacije"
            alat_int = 0
        End If
    End Sub

    Private Sub Button8_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button8.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Postavke aplikacije"
            alat_int = 0
        End If
    End Sub

    Private Sub Button9_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button9.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Crtaj liniju"
            alat_int = 0
        End If
    End Sub

    Private Sub Button10_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button10.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Crtaj cijev"
            alat_int = 0
        End If
    End Sub

    Private Sub Button11_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button11.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Ubaci luk,račvu..."
            alat_int = 0
        End If
    End Sub

    Private Sub Button12_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button12.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Postavi odvod"
            alat_int = 0
        End If
    End Sub

    Private Sub Button13_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button13.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Postavi vertikalnu grupu objekata"
            alat_int = 0
        End If
    End Sub

    Private Sub Button14_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button14.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Postavke objekta i ispis teksta cijevi"
            alat_int = 0
        End If
    End Sub

    Private Sub Button15_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button15.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izradi predložak sheme"
            alat_int = 0
        End If
    End Sub

    Private Sub Button19_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button19.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izradi autonumerirane oznake"
            alat_int = 0
        End If
    End Sub

    Private Sub Button20_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button20.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izradi oznaku"
            alat_int = 0
        End If
    End Sub

    Private Sub Button23_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button23.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Kopiraj označeni dio"
            alat_int = 0
        End If
    End Sub

    Private Sub Button24_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button24.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Kopiraj na druge etaže"
            alat_int = 0
        End If
    End Sub

    Private Sub Button21_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button21.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Micanje označenog djela"
            alat_int = 0
        End If
    End Sub


    Private Sub Button22_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button22.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Brisanje označenog djela"
            alat_int = 0
        End If
    End Sub

    Private Sub Button16_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button16.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Odznači objekte"
            alat_int = 0
        End If
    End Sub

    Private Sub Button17_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button17.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Brojač objekata"
            alat_int = 0
        End If
    End Sub

    Private Sub Button18_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button18.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Brojač sanitarija"
            alat_int = 0
        End If
    End Sub

    Private Sub Button25_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button25.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Iscrtaj oznaku izljevnog mjesta"
            alat_int = 0
        End If
    End Sub

    Private Sub Button26_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button26.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Postavi izljevno mjesto"
            alat_int = 0
        End If
    End Sub

    Private Sub Button27_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button27.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izračun protoka"
            alat_int = 0
        End If
    End Sub

    Private Sub Button29_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button29.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Ispis podataka izračuna"
            alat_int = 0
        End If
    End Sub

    Private Sub Button30_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button30.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izmjeni koeficjente DIN 1986 norme"
            alat_int = 0
        End If
    End Sub

    Private Sub Button31_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button31.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izmjeni koeficjente Samingove metode"
            alat_int = 0
        End If
    End Sub

    Private Sub Button32_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button32.Click
        Utils.SetFocusToDwgView()
        tip_proracuna_1 = 1

        Using frm As New Form_din
            Application.ShowModalDialog(frm)
        End Using
    End Sub

    Private Sub Button32_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button32.MouseMove
        If alat_int = 1 Then
            Label1.Visible = True
            Label1.Text = "Alat: Izmjeni koeficjente HRN EN 12056 norme"
            alat_int = 0
        End If
    End Sub

    Private Sub GroupBox2_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles GroupBox2.Enter

    End Sub

    Private Sub GroupBox2_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles GroupBox2.MouseMove
        ' Re-arms the latch and hides the label, so the next button the mouse enters can show its
        ' own name.
        alat_int = 1
        Label1.Visible = False
    End Sub

    Private Sub Paleta1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        alat_int = 1
        Label1.Visible = False
    End Sub

    Private Sub Button28_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button28.Click

    End Sub

    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox3.CheckedChanged
        ' When checked, GroupBox4 is shown on mypalleteWD instead of GroupBoxes 1 to 3, and Label7
        ' is hidden.
        If CheckBox3.Checked = True Then
            mypalleteWD.GroupBox1.Visible = False
            mypalleteWD.GroupBox2.Visible = False
            mypalleteWD.GroupBox3.Visible = False
            mypalleteWD.GroupBox4.Visible = True
            mypalleteWD.Label7.Visible = False
            ' NumericUpDown4 is placed 31 pixels to the right of Label10; unchecking does not move
            ' it back.
            NumericUpDown4.Location = New Point(Label10.Location.X + 31, Label10.Location.Y)
        Else
            mypalleteWD.GroupBox1.Visible = True
            mypalleteWD.GroupBox2.Visible = True
            mypalleteWD.GroupBox3.Visible = True
            mypalleteWD.GroupBox4.Visible = False
            mypalleteWD.Label7.Visible = True
        End If
    End Sub


    Private Sub Button37_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button37.Click
        ' Rotation happens only when Button49 and Button50 on mypalleteWD both still use the
        ' visual-style back color.
        If mypalleteWD.Button49.UseVisualStyleBackColor = True And mypalleteWD.Button50.UseVisualStyleBackColor = True Then

            If mypalleteWD.CheckBox1.Checked = True Then
                ' Each click turns kut_3D by -45 degrees. With both check boxes checked it turns
                ' twice, 90 degrees in all, and PictureBox2 is redrawn twice.
                kut_3D = kut_3D - 45
                ' The images are rotated by kut_3D minus the NumericUpDown4 offset, taken before
                ' kut_3D is wrapped.
                rotacija_PICTUREBOX1(mypalleteWD.ImageList1.Images.Item(0), (kut_3D - mypalleteWD.NumericUpDown4.Value))
                rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images.Item(0), (kut_3D - mypalleteWD.NumericUpDown4.Value))
                ' The wrap only applies past ±360, so -360 itself is kept, while -405 becomes -45.
                If kut_3D > 360 Then kut_3D = kut_3D - 360
                If kut_3D < -360 Then kut_3D = kut_3D + 360
                ' Dividing by 57.2957795 converts degrees to radians. For example, kut_3D = -45
                ' with an offset of 0 gives KUT_H = 45 / 57.2957795 ≈ 0.785.
                KUT_H = ((kut_3D * (-1)) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795
            End If

            If mypalleteWD.CheckBox2.Checked = True Then
                kut_3D = kut_3D - 45
                rotacija_PICTUREBOX2(mypalleteWD.ImageList2.Images.Item(0), (kut_3D - mypalleteWD.NumericUpDown4.Value))
                If kut_3D > 360 Then kut_3D = kut_3D - 360
                If kut_3D < -360 Then kut_3D = kut_3D + 360
                ' KUT_V follows the same formula as KUT_H, using the kut_3D value after the second
                ' decrement when both boxes are checked.
                KUT_V = ((kut_3D * (-1)) + CDbl(mypalleteWD.NumericUpDown4.Value)) / 57.2957795
            End If

        End If
        ' Focus goes back to the drawing even when no rotation took place.
        Utils.SetFocusToDwgView()
    End Sub

End Class
