' Lets the user preview a rotated symbol image and writes the form's edited values onto an AutoCAD
' drawing object as extended data. Each radio-button handler redraws PictureBox1 from the first
' ImageList2 image through RotateImageByA and disposes the image it replaces. Button2_Click first
' rebuilds two packed strings from the ListViews and checkboxes. Then, in one transaction, it
' registers the ISSObjekt application if needed and stores sixteen typed values on the object
' whose id is grupa1_id. Button1_Click runs that save and then Button3_Click.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports System.Drawing.Imaging

Partial Public Class Form8
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' ** dio kod rotiranje slike, rotation angle = 0
        RadioButton1.Checked = True
        ' When this changes RadioButton3's state, its CheckedChanged handler runs and draws the
        ' unrotated preview.
        RadioButton3.Checked = True


    End Sub
    ''' <summary>
    ''' Draws bmp rotated by angle degrees about its own centre onto a fixed 75 by 75 canvas,
    ''' clipping anything that falls outside that square; the caller owns the new bitmap.
    ''' </summary>
    Function RotateImageByA(ByVal bmp As Bitmap, ByVal angle As Single) As Bitmap
        Dim rotatedImage As New Bitmap(75, 75)
        Using g As Graphics = Graphics.FromImage(rotatedImage)
            ' Moving the origin to the centre, rotating, then moving back makes the turn pivot on
            ' the image centre, (37.5, 37.5) for a 75 by 75 source, instead of the top-left
            ' corner.
            g.TranslateTransform(bmp.Width / 2, bmp.Height / 2)
            g.RotateTransform(angle)
            g.TranslateTransform(-bmp.Width / 2, -bmp.Height / 2)
            g.DrawImage(bmp, New Point(0, 0))
        End Using
        Return rotatedImage
    End Function

    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        Dim image16 As Bitmap = ImageList2.Images(0)
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = RotateImageByA(image16, 0)
        ' The old preview is disposed only after PictureBox1 points at the new one, so the control
        ' never shows a disposed image.
        If oldImage IsNot Nothing Then oldImage.Dispose()
        image16.Dispose()

    End Sub

    Private Sub RadioButton4_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton4.CheckedChanged
        Dim image16 As Bitmap = ImageList2.Images(0)
        Dim oldImage As Image = PictureBox1.Image
        ' 270 degrees in GDI+'s clockwise direction is a quarter turn counterclockwise.
        PictureBox1.Image = RotateImageByA(image16, 270)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        image16.Dispose()

    End Sub


    Private Sub RadioButton5_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton5.CheckedChanged
        Dim image16 As Bitmap = ImageList2.Images(0)
        Dim oldImage As Image = PictureBox1.Image
        PictureBox1.Image = RotateImageByA(image16, 0)
        If oldImage IsNot Nothing Then oldImage.Dispose()
        image16.Dispose()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim objekti As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim i As Integer

        ' prvi1 keeps the current packed value unless one of the two branches below replaces it.
        Dim prvi1 As String = podatak15_form6_c

        If CheckBox2.Visible = True And CheckBox2.Checked = True Then

            prvi1 = "IssObjekt"
            ' The loop bound is read once, and each removal of item 0 shifts the rest down, so
            ' Count iterations empty the list.
            For i = 0 To ListView1.Items.Count - 1

                ListView1.Items(0).Remove()

            Next i
            DataGridView1.Rows(7).Cells(1).Value = "Ne"
            CheckBox2.Visible = False
            CheckBox2.Checked = False

        ElseIf ListView1.Items.Count > 0 Then

            ' Packs every row, last row first, as three semicolon-separated fields with no
            ' trailing separator; ListView2 needs at least as many items as ListView1. For rows A
            ' ("a","1") with ListView2 "X" and B ("b","2") with "Y", the result is "b;2;Y;a;1;X".
            prvi1 = ""
            Dim o1 As Integer
            For i = 0 To ListView1.Items.Count - 1
                o1 = ListView1.Items.Count - 1 - i
                If i = ListView1.Items.Count - 1 Then
                    prvi1 = prvi1 & ListView1.Items(o1).SubItems(0).Text & ";" & ListView1.Items(o1).SubItems(1).Text & ";" & ListView2.Items(o1).SubItems(0).Text
                Else
                    prvi1 = prvi1 & ListView1.Items(o1).SubItems(0).Text & ";" & ListView1.Items(o1).SubItems(1).Text & ";" & ListView2.Items(o1).SubItems(0).Text & ";"

                End If
            Next i

        End If
        podatak15_form6_c = prvi1
        Dim prvi2 As String = podatak14_form6_c
        ' Same marker logic as above for the second packed value, which has no list to rebuild.
        If CheckBox1.Visible = True And CheckBox1.Checked = True Then

            prvi2 = "IssObjekt"
            DataGridView1.Rows(6).Cells(1).Value = "Ne"
            CheckBox1.Visible = False
            CheckBox1.Checked = False
        Else
            prvi2 = podatak14_form6_c

        End If
        podatak14_form6_c = prvi2
        ' Grid row 5 is both kept in podatak7 and written to slot 7 below.
        podatak7_form6_c = DataGridView1.Rows(5).Cells(1).Value

        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = objekti.TransactionManager.StartTransaction()

            Dim myBlocks As Autodesk.AutoCAD.DatabaseServices.BlockTable = tr.GetObject(objekti.BlockTableId, OpenMode.ForRead)

            ' Opened for write because its XData is replaced further down.
            Dim grupe As DBObject = tr.GetObject(grupa1_id, OpenMode.ForWrite)

            Dim regApps As Autodesk.AutoCAD.DatabaseServices.RegAppTable =
            DirectCast(tr.GetObject(objekti.RegAppTableId,
            OpenMode.ForRead),
            Autodesk.AutoCAD.DatabaseServices.RegAppTable)

            'Add the new appname
            If regApps.Has("ISSObjekt") = False Then
                ' The table was opened read-only, so it must be upgraded before a record can be
                ' added.
                regApps.UpgradeOpen()
                Dim appTblRcd As New RegAppTableRecord
                appTblRcd.Name = "ISSObjekt"
                regApps.Add(appTblRcd)
                ' Hands the new record to the transaction so it is saved on commit.
                tr.AddNewlyCreatedDBObject(appTblRcd, True)
            End If

            'Create xdata
            Dim rbList(15) As TypedValue
            ' Slot 0 must name the registered application. Slots 1 to 15 are plain strings told
            ' apart only by position, so their order must stay fixed.
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "ISSObjekt"), 0)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak1_form6_c), 1)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak2_form6_c), 2)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak3_form6_c), 3)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak4_form6_c), 4)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak5_form6_c), 5)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak6_form6_c), 6)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, DataGridView1.Rows(5).Cells(1).Value), 7)

            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Button6.Text), 8)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Button5.Text), 9)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, Button4.Text), 10)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak11_form6_c), 11)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak12_form6_c), 12)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, podatak13_form6_c), 13)

            ' Slots 14 and 15 hold either the "IssObjekt" marker or the packed text built above.
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, prvi2), 14)
            rbList.SetValue(New TypedValue(DxfCode.ExtendedDataAsciiString, prvi1), 15)
            Dim rb As New ResultBuffer(rbList)

            'create Xdata
            grupe.XData = rb
            ' The form-level copies take the button captions only after those captions are placed
            ' in the buffer.
            podatak8_form6_c = Button6.Text
            podatak9_form6_c = Button5.Text
            podatak10_form6_c = Button4.Text
            regApps.Dispose()
            ' Without this commit, disposing the transaction at End Using would discard both the
            ' new application record and the extended data.
            tr.Commit()

        End Using

        ' Hands focus back to the AutoCAD main window.
        SetFocus(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle)


    End Sub

    ''' <summary>
    ''' U redu: writes the edits back as Button2 does, then closes as Button3 does.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Button2_Click(sender, e)
        Button3_Click(sender, e)
    End Sub

End Class
