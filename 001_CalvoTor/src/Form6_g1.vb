' Lets the user pick one of sixteen fixture categories and writes that choice, with fourteen other
' shared strings, as "ISSObjekt" XData onto the drawing object identified by grupa1_id. Load
' preselects the radio button matching the current podatak14_form6_c value, so that value and
' grupa1_id must be set before the form is shown. Shown sets the button icons, moves the form onto
' the screen named in the registry and hides the control box. Button2 does the writing and Button1
' closes without changes.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.Win32

Public Class Form6_g1
    ''' <summary>
    ''' Closes without touching the drawing, so podatak14_form6_c keeps whatever value it had.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dispose()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Each check runs on its own, so a later checked button would override an earlier one; if
        ' none is checked, the previous category value is written unchanged.
        If RadioButton1.Checked = True Then podatak14_form6_c = "WC skoljka"
        If RadioButton2.Checked = True Then podatak14_form6_c = "Pisoar"
        If RadioButton3.Checked = True Then podatak14_form6_c = "Bide"
        If RadioButton4.Checked = True Then podatak14_form6_c = "Tus kada"
        If RadioButton5.Checked = True Then podatak14_form6_c = "Lezeca kada"
        If RadioButton6.Checked = True Then podatak14_form6_c = "Jacuzzi"
        If RadioButton7.Checked = True Then podatak14_form6_c = "Umivaonik"
        If RadioButton8.Checked = True Then podatak14_form6_c = "Perilica rublja"
        If RadioButton9.Checked = True Then podatak14_form6_c = "Perilica suda"
        If RadioButton10.Checked = True Then podatak14_form6_c = "Sudoper"
        If RadioButton11.Checked = True Then podatak14_form6_c = "Trocadero"
        If RadioButton12.Checked = True Then podatak14_form6_c = "Podzbukni sifon"
        If RadioButton13.Checked = True Then podatak14_form6_c = "Kanalica"
        If RadioButton14.Checked = True Then podatak14_form6_c = "Kondenzat"
        ' The category spelling "IssObjekt" is a separate string from the registered application
        ' name "ISSObjekt", and Load compares against this same spelling.
        If RadioButton15.Checked = True Then podatak14_form6_c = "IssObjekt"
        If RadioButton16.Checked = True Then podatak14_form6_c = "Resetka"

        Dim acCurDb As Database
        acCurDb = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            Dim acBlkTbl As BlockTable
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
            ' Opened for write because its XData is replaced below; grupa1_id must belong to the
            ' active drawing's database.
            Dim grupa1_objekt As DBObject = acTrans.GetObject(grupa1_id, OpenMode.ForWrite)

            Dim acRegAppTbl As RegAppTable
            acRegAppTbl = acTrans.GetObject(acCurDb.RegAppTableId,
                                        OpenMode.ForRead)

            ' AutoCAD rejects XData whose application name is not registered in the RegAppTable,
            ' so the name is added once per drawing before use.
            If acRegAppTbl.Has("ISSObjekt") = False Then
                ' The table was opened for read, so it must be upgraded before a record can be
                ' added.
                acRegAppTbl.UpgradeOpen()
                Dim acRegAppTblRec As New RegAppTableRecord

                acRegAppTblRec.Name = "ISSObjekt"
                acRegAppTbl.Add(acRegAppTblRec)
                acTrans.AddNewlyCreatedDBObject(acRegAppTblRec, True)
            End If
            ' Sixteen slots (0 to 15): slot 0 names the application and slots 1 to 15 hold
            ' podatak1 to podatak15 in order, with the chosen category at slot 14; readers depend
            ' on these positions.
            Dim resb1(15) As TypedValue
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak1_form6_c), 1)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak2_form6_c), 2)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak3_form6_c), 3)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak4_form6_c), 4)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak5_form6_c), 5)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak6_form6_c), 6)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak7_form6_c), 7)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak8_form6_c), 8)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak9_form6_c), 9)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak10_form6_c), 10)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak11_form6_c), 11)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak12_form6_c), 12)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak13_form6_c), 13)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak14_form6_c), 14)
            resb1.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak15_form6_c), 15)
            Dim rb1 As New ResultBuffer(resb1)
            ' Assigning XData replaces only this application's data on the object; other
            ' applications' XData stays.
            grupa1_objekt.XData = rb1
            acRegAppTbl.Dispose()
            ' Without Commit the transaction would abort when disposed and the XData and new
            ' regapp would be discarded.
            acTrans.Commit()
            acTrans.Dispose()
        End Using
        Dispose()
    End Sub

    Private Sub Form6_g1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A stored value matches at most one string, so exiting early skips nothing; a value
        ' matching none leaves no button preselected.
        If podatak14_form6_c = "IssObjekt" Then RadioButton15.Checked = True : Exit Sub
        If podatak14_form6_c = "WC skoljka" Then RadioButton1.Checked = True
        If podatak14_form6_c = "Pisoar" Then RadioButton2.Checked = True
        If podatak14_form6_c = "Bide" Then RadioButton3.Checked = True
        If podatak14_form6_c = "Tus kada" Then RadioButton4.Checked = True
        If podatak14_form6_c = "Lezeca kada" Then RadioButton5.Checked = True
        If podatak14_form6_c = "Jacuzzi" Then RadioButton6.Checked = True
        If podatak14_form6_c = "Umivaonik" Then RadioButton7.Checked = True
        If podatak14_form6_c = "Perilica rublja" Then RadioButton8.Checked = True
        If podatak14_form6_c = "Perilica suda" Then RadioButton9.Checked = True
        If podatak14_form6_c = "Sudoper" Then RadioButton10.Checked = True
        If podatak14_form6_c = "Trocadero" Then RadioButton11.Checked = True
        If podatak14_form6_c = "Podzbukni sifon" Then RadioButton12.Checked = True
        If podatak14_form6_c = "Kanalica" Then RadioButton13.Checked = True
        If podatak14_form6_c = "Kondenzat" Then RadioButton14.Checked = True
        If podatak14_form6_c = "Resetka" Then RadioButton16.Checked = True
    End Sub

    Private Sub Form6_g1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Dim picture As Image = My.Resources.zatvori

        Button1.Image = ResizeImageForButton(picture, Button1, 30)

        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText


        Dim picture1 As Image = My.Resources.potvrdi

        Button2.Image = ResizeImageForButton(picture1, Button2, 30)

        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        ' When the registry value is missing this stays "0", and if no screen's DeviceName equals
        ' it, the form keeps its default position.
        Dim Screen_Name As String = "0"

        ' Check for an ESSmonitor entry.
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            Screen_Name = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)
        End If

        ' Find the screen named in the registry and move the form there.
        For Each scrn As Screen In Screen.AllScreens
            If scrn.DeviceName.ToString = Screen_Name Then
                StartPosition = FormStartPosition.Manual

                ' Center on screen
                Dim y As Integer = CInt(scrn.WorkingArea.Height / 2 - Height / 2)
                Dim x As Integer = CInt(scrn.WorkingArea.Width / 2 - Width / 2)
                ' Adding the working area's origin puts the point on that monitor, e.g. a second
                ' screen starting at (1920, 0) yields (2680, 370).
                Location = scrn.WorkingArea.Location + New Point(x, y)
                Exit For
            End If
        Next scrn

        ' With the title-bar buttons hidden, the form is closed through Button1 or Button2.
        ControlBox = False

    End Sub

End Class
