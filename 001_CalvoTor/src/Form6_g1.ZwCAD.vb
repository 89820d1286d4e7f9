' Presents a dialog where one of sixteen radio buttons picks a category string, and attaches that
' string with other shared values as extended data on a drawing object. Load checks the radio
' button matching the current podatak14_form6_c. The confirm button maps the checked button back
' to that variable, then writes the ISSObjekt record to the object whose id is in grupa1_id. The
' record holds podatak1_form6_c to podatak15_form6_c. Both buttons hand focus back to the CAD main
' window and dispose the form. Shown sets the button icons and centres the form on the monitor
' named in the registry.
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports Microsoft.Win32

Public Class Form6_g1

    ''' <summary>
    ''' Closes without touching the drawing, so the shared values and the object's extended data
    ''' stay as they were.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SetFocus(Application.MainWindow.Handle)
        Dispose()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Each check is an independent If. If several buttons were checked the last match would
        ' win. If none is checked, the previous value of podatak14_form6_c is kept and written
        ' unchanged.
        If RadioButton1.Checked Then
            podatak14_form6_c = "WC skoljka"
        End If
        If RadioButton2.Checked Then
            podatak14_form6_c = "Pisoar"
        End If
        If RadioButton3.Checked Then
            podatak14_form6_c = "Bide"
        End If
        If RadioButton4.Checked Then
            podatak14_form6_c = "Tus kada"
        End If
        If RadioButton5.Checked Then
            podatak14_form6_c = "Lezeca kada"
        End If
        If RadioButton6.Checked Then
            podatak14_form6_c = "Jacuzzi"
        End If
        If RadioButton7.Checked Then
            podatak14_form6_c = "Umivaonik"
        End If
        If RadioButton8.Checked Then
            podatak14_form6_c = "Perilica rublja"
        End If
        If RadioButton9.Checked Then
            podatak14_form6_c = "Perilica suda"
        End If
        If RadioButton10.Checked Then
            podatak14_form6_c = "Sudoper"
        End If
        If RadioButton11.Checked Then
            podatak14_form6_c = "Trocadero"
        End If
        If RadioButton12.Checked Then
            podatak14_form6_c = "Podzbukni sifon"
        End If
        If RadioButton13.Checked Then
            podatak14_form6_c = "Kanalica"
        End If
        If RadioButton14.Checked Then
            podatak14_form6_c = "Kondenzat"
        End If
        If RadioButton15.Checked Then
            ' The spelling "IssObjekt" differs from the application name "ISSObjekt" used for the
            ' extended data, and Form6_g1_Load compares against this exact spelling.
            podatak14_form6_c = "IssObjekt"
        End If
        If RadioButton16.Checked Then
            podatak14_form6_c = "Resetka"
        End If

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database

        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            ' grupa1_id must refer to an object in the active document's database. The object is
            ' opened for write because its extended data is replaced below.
            Dim entt As DBObject = tr.GetObject(grupa1_id, OpenMode.ForWrite)
            Dim rat As RegAppTable = tr.GetObject(db.RegAppTableId, OpenMode.ForRead)
            ' Extended data can only be stored under a registered application name, so the name is
            ' added once. UpgradeOpen switches the table to write only in that case.
            If rat.Has("ISSObjekt") = False Then
                rat.UpgradeOpen()
                Dim ratr As New RegAppTableRecord
                ratr.Name = "ISSObjekt"
                rat.Add(ratr)
                tr.AddNewlyCreatedDBObject(ratr, True)
            End If
            ' The bound 15 gives sixteen slots. Slot 0 holds the 1001 application-name entry, and
            ' slots 1 to 15 hold 1000 string entries for podatak1 to podatak15 in order, so the
            ' chosen category lands in slot 14.
            Dim acTypValAr(15) As TypedValue
            acTypValAr.SetValue(New TypedValue(1001, "ISSObjekt"), 0)
            acTypValAr.SetValue(New TypedValue(1000, podatak1_form6_c), 1)
            acTypValAr.SetValue(New TypedValue(1000, podatak2_form6_c), 2)
            acTypValAr.SetValue(New TypedValue(1000, podatak3_form6_c), 3)
            acTypValAr.SetValue(New TypedValue(1000, podatak4_form6_c), 4)
            acTypValAr.SetValue(New TypedValue(1000, podatak5_form6_c), 5)
            acTypValAr.SetValue(New TypedValue(1000, podatak6_form6_c), 6)
            acTypValAr.SetValue(New TypedValue(1000, podatak7_form6_c), 7)
            acTypValAr.SetValue(New TypedValue(1000, podatak8_form6_c), 8)
            acTypValAr.SetValue(New TypedValue(1000, podatak9_form6_c), 9)
            acTypValAr.SetValue(New TypedValue(1000, podatak10_form6_c), 10)
            acTypValAr.SetValue(New TypedValue(1000, podatak11_form6_c), 11)
            acTypValAr.SetValue(New TypedValue(1000, podatak12_form6_c), 12)
            acTypValAr.SetValue(New TypedValue(1000, podatak13_form6_c), 13)
            acTypValAr.SetValue(New TypedValue(1000, podatak14_form6_c), 14)
            acTypValAr.SetValue(New TypedValue(1000, podatak15_form6_c), 15)
            Dim rb As ResultBuffer = New ResultBuffer(acTypValAr)
            ' Assigning XData replaces whatever the object already held under ISSObjekt with this
            ' record.
            entt.XData = rb
            rat.Dispose()
            ' Nothing reaches the drawing until Commit. An exception earlier leaves the Using
            ' block and the changes are discarded.
            tr.Commit()
            tr.Dispose()
        End Using
        SetFocus(Application.MainWindow.Handle)
        Dispose()
    End Sub

    Private Sub Form6_g1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' "IssObjekt" is matched first and ends the method. The other values are compared as exact
        ' strings. A value matching none leaves the radio buttons in their designed state.
        If podatak14_form6_c = "IssObjekt" Then
            RadioButton15.Checked = True
            Exit Sub
        End If
        If podatak14_form6_c = "WC skoljka" Then
            RadioButton1.Checked = True
        End If
        If podatak14_form6_c = "Pisoar" Then
            RadioButton2.Checked = True
        End If
        If podatak14_form6_c = "Bide" Then
            RadioButton3.Checked = True
        End If
        If podatak14_form6_c = "Tus kada" Then
            RadioButton4.Checked = True
        End If
        If podatak14_form6_c = "Lezeca kada" Then
            RadioButton5.Checked = True
        End If
        If podatak14_form6_c = "Jacuzzi" Then
            RadioButton6.Checked = True
        End If
        If podatak14_form6_c = "Umivaonik" Then
            RadioButton7.Checked = True
        End If
        If podatak14_form6_c = "Perilica rublja" Then
            RadioButton8.Checked = True
        End If
        If podatak14_form6_c = "Perilica suda" Then
            RadioButton9.Checked = True
        End If
        If podatak14_form6_c = "Sudoper" Then
            RadioButton10.Checked = True
        End If
        If podatak14_form6_c = "Trocadero" Then
            RadioButton11.Checked = True
        End If
        If podatak14_form6_c = "Podzbukni sifon" Then
            RadioButton12.Checked = True
        End If
        If podatak14_form6_c = "Kanalica" Then
            RadioButton13.Checked = True
        End If
        If podatak14_form6_c = "Kondenzat" Then
            RadioButton14.Checked = True
        End If
        If podatak14_form6_c = "Resetka" Then
            RadioButton16.Checked = True
        End If
    End Sub

    Private Sub Form6_g1_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The icons are assigned at Shown, when the buttons already have their final size for
        ' ResizeImageForButton to use.
        Dim closeimg As Image = My.Resources.zatvori
        Button1.Image = ResizeImageForButton(closeimg, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText
        Dim confirm As Image = My.Resources.potvrdi
        Button2.Image = ResizeImageForButton(confirm, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim sMonitor As Screen
        ' If the registry value is absent, OnMon stays "0". The form then keeps its default
        ' position unless a screen reports that device name.
        Dim OnMon As String = "0"
        If Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", vbNullString) IsNot vbNullString Then OnMon = Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", vbNullString)
        For Each sMonitor In Screen.AllScreens
            If sMonitor.DeviceName.ToString = OnMon Then
                Me.StartPosition = FormStartPosition.Manual
                Dim y, x As Integer
                ' For example, a 1920×1040 working area and a 500×500 form give x = 710 and y =
                ' 270 from the working area's top-left corner.
                y = (sMonitor.WorkingArea.Height / 2) - (Me.Height / 2)
                x = (sMonitor.WorkingArea.Width / 2) - (Me.Width / 2)
                ' Adding the working area's location turns the offsets into virtual-screen
                ' coordinates, so the form lands on that monitor and not on the primary one.
                Me.Location = sMonitor.WorkingArea.Location + New Point(x, y)
                ' Only the first screen whose device name matches is used.
                Exit Sub
            End If
        Next
    End Sub
End Class
