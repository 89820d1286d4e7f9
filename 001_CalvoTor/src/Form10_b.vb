' Draws a table into the active AutoCAD drawing from the rows of a grid on this form. When the
' form loads, dots in the grid's sixth column become commas. The draw button then hides the form,
' asks for the table's top-left point, adds the header lines and texts to model space, then adds
' one band of lines and texts per grid row, commits and closes the form. Every position comes from
' the picked point in multiples of the scale SC, and each point is built from the one before it.
' When shown, the form sets its button images and centres itself on the screen named by a registry
' value, if that screen is connected.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Win32.Registry

''' <summary>
''' DataGridView1 is the data source shared by the load handler, which rewrites its sixth column,
''' and the draw handler, which reads all six columns of each drawn row.
''' </summary>
Public Class Form10_b

    ''' <summary>
    ''' Only hides the form, so the instance and its grid entries stay in memory and reappear if the
    ''' same form is shown again.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Hide()
    End Sub

    Private Sub Form10_b_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A runtime error in this handler, such as a cell value that cannot be compared or has no
        ' Replace member, is skipped and execution goes on with the next statement, so one bad
        ' cell does not stop the remaining rows.
        On Error Resume Next

        ' Works only on the rows the grid holds when the form loads; rows entered later keep their
        ' dots and are drawn as typed.
        For t = 0 To DataGridView1.Rows.Count - 1
            If DataGridView1.Rows(t).Cells(5).Value <> Nothing Or DataGridView1.Rows(t).Cells(5).Value <> "" Then
                ' Rewrites the sixth column in place: "12.5" becomes "12,5". Every dot is
                ' replaced, so "1.234.5" becomes "1,234,5".
                DataGridView1.Rows(t).Cells(5).Value = DataGridView1.Rows(t).Cells(5).Value.Replace(".", ",")
            End If

        Next

    End Sub

    ''' <summary>
    ''' From the top-left point P this builds a six-column table: a header 2*SC tall, then one band
    ''' 1*SC tall for each drawn grid row, with every column 4*SC wide.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim acDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database

        Dim acBlkTbl As BlockTable
        Dim acLine As Line
        Dim acDBText As DBText

        ' Scale for every size in the table. With SC = 100, columns are 400 wide, the header is
        ' 200 tall, rows are 100 tall, header text is 25 high and row text 20 high. A table with
        ' three drawn rows therefore spans 2400 by 500 units.
        Dim SC As Integer
        SC = 100
        ' The form is hidden before the point prompt so it does not cover the drawing while the
        ' user picks.
        Hide()
        ' All entities are created inside this one transaction, so an exception or an early exit
        ' before Commit leaves the drawing unchanged.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            ' Model space is opened for write because every line and text below is appended to it
            ' within this transaction.
            acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acPt3d As Point3d
            Dim acPt3dInicij As Point3d
            Dim acPtOptInicij As New PromptPointOptions("")
            Dim acPtRes As PromptPointResult

            acPtOptInicij.Message = vbLf & "Oznacite gornju lijevu tocku tablice (ili pritisnite ESC za izlaz): "
            acPtRes = acDoc.Editor.GetPoint(acPtOptInicij)
            acPt3dInicij = acPtRes.Value
            ' Z is forced to 0, so the whole table lies in the XY plane at zero elevation whatever
            ' height the picked point had. Value is read before the status is checked, but it is
            ' only used once the Cancel test below has passed.
            acPt3d = New Point3d(acPt3dInicij.X, acPt3dInicij.Y, 0.0)

            ' On Esc the transaction ends without Commit, so nothing is added, and the form stays
            ' hidden rather than closed. Only the Cancel status leaves here.
            If acPtRes.Status = PromptStatus.Cancel Then
                acTrans.Dispose()
                Exit Sub
            End If

            Dim acPt3d0 As Point3d
            Dim acPt3d0_90 As Point3d
            Dim acPt3d0_180 As Point3d
            Dim acPt3d0_270 As Point3d
            Dim acPt3d90_0 As Point3d
            Dim acPt3d90_90 As Point3d
            Dim acPt3d90_180 As Point3d
            Dim acPt3d90_270 As Point3d
            Dim acPt3d180_0 As Point3d
            Dim acPt3d180_90 As Point3d
            Dim acPt3d180_180 As Point3d
            Dim acPt3d180_270 As Point3d
            Dim acPt3d270_0 As Point3d
            Dim acPt3d2 As Point3d
            Dim acPt3d3 As Point3d
            Dim acPt3d4 As Point3d
            Dim acPt3d5 As Point3d
            Dim acPt3d6 As Point3d
            Dim acPt3d7 As Point3d
            Dim acPt3dRow1 As Point3d
            Dim acPt3dRow2 As Point3d
            Dim acPt3dRow3 As Point3d
            Dim acPt3dRow4 As Point3d
            Dim acPt3dRow5 As Point3d
            Dim acPt3dRow6 As Point3d
            Dim acPt3dNext1 As Point3d
            Dim acPt3dNext2 As Point3d
            Dim acPt3dNext3 As Point3d
            Dim acPt3dNext4 As Point3d
            Dim acPt3dNext5 As Point3d
            Dim acPt3dNext6 As Point3d
            Dim acPt3dRow7 As Point3d
            Dim acPt3dNext7 As Point3d

            ' The top edge is built from P in segments of 4*SC, ending at X offsets 400, 800, 1200
            ' and 1600 with SC = 100. Throughout this method PolarPoint gets angle 0 for steps
            ' across the table and 4.71238898, three quarters of a turn in radians, for steps down
            ' it.
            acPt3d0 = PolarPoint(acPt3d, 0, 4 * SC)
            acLine = New Line(acPt3d, acPt3d0)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acPt3d0_90 = PolarPoint(acPt3d0, 0, 4 * SC)
            acLine = New Line(acPt3d0, acPt3d0_90)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acPt3d0_180 = PolarPoint(acPt3d0_90, 0, 4 * SC)
            acLine = New Line(acPt3d0_90, acPt3d0_180)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acPt3d0_270 = PolarPoint(acPt3d0_180, 0, 4 * SC)
            acLine = New Line(acPt3d0_180, acPt3d0_270)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' acPt3d90_0 (X+2000) and acPt3d90_90 (X+2400, the top-right corner) close the top
            ' edge. Only the segment up to acPt3d90_0 is drawn here; the last top segment is added
            ' after the verticals.
            acPt3d90_0 = PolarPoint(acPt3d0_270, 0, 4 * SC)
            acPt3d90_90 = PolarPoint(acPt3d90_0, 0, 4 * SC)
            acLine = New Line(acPt3d0_270, acPt3d90_0)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' Seven header verticals drop 2*SC from the top-edge points at X offsets 0 to 2400.
            ' Their lower ends are the header's bottom corners and later the first data row's
            ' starting corners.
            acPt3d90_180 = PolarPoint(acPt3d, 4.71238898, 2 * SC)
            acLine = New Line(acPt3d, acPt3d90_180)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acPt3d90_270 = PolarPoint(acPt3d0, 4.71238898, 2 * SC)
            acLine = New Line(acPt3d0, acPt3d90_270)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acPt3d180_0 = PolarPoint(acPt3d0_90, 4.71238898, 2 * SC)
            acLine = New Line(acPt3d0_90, acPt3d180_0)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acPt3d180_90 = PolarPoint(acPt3d0_180, 4.71238898, 2 * SC)
            acLine = New Line(acPt3d0_180, acPt3d180_90)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acPt3d180_180 = PolarPoint(acPt3d0_270, 4.71238898, 2 * SC)
            acLine = New Line(acPt3d0_270, acPt3d180_180)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' The lower ends of the two rightmost verticals are computed together: acPt3d180_270
            ' under X+2000 and acPt3d270_0 under the top-right corner at X+2400.
            acPt3d180_270 = PolarPoint(acPt3d90_0, 4.71238898, 2 * SC)
            acPt3d270_0 = PolarPoint(acPt3d90_90, 4.71238898, 2 * SC)
            acLine = New Line(acPt3d90_0, acPt3d90_90)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' Bottom edge of the sixth header cell, from X+2000 to X+2400 at depth 2*SC.
            acLine = New Line(acPt3d180_270, acPt3d270_0)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' Right border of the header, from the top-right corner down to acPt3d270_0.
            acLine = New Line(acPt3d90_90, acPt3d270_0)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(acPt3d90_0, acPt3d180_270)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' The remaining bottom segments join the lower ends from left to right, covering X 0
            ' to 2000 in steps of 400.
            acLine = New Line(acPt3d90_180, acPt3d90_270)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(acPt3d90_270, acPt3d180_0)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(acPt3d180_0, acPt3d180_90)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(acPt3d180_90, acPt3d180_180)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(acPt3d180_180, acPt3d180_270)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' First header anchor: 1*SC down and 2*SC right of P, at (200, -100) with SC = 100,
            ' the centre of the first 400-by-200 cell. Each following anchor is 4*SC further
            ' right, at the centre of the next cell.
            acPt3d2 = PolarPoint(PolarPoint(acPt3d, 4.71238898, 1 * SC), 0, 2 * SC)
            acPt3d3 = PolarPoint(acPt3d2, 0, 4 * SC)
            acPt3d4 = PolarPoint(acPt3d3, 0, 4 * SC)
            acPt3d5 = PolarPoint(acPt3d4, 0, 4 * SC)
            acPt3d6 = PolarPoint(acPt3d5, 0, 4 * SC)
            acPt3d7 = PolarPoint(acPt3d6, 0, 4 * SC)

            ' Header texts are centred on their anchors both ways. With these non-default modes,
            ' AlignmentPoint and not Position fixes where the text sits. WidthFactor 0.8 draws the
            ' glyphs at 80% of normal width.
            acDBText = New DBText()
            acDBText.SetDatabaseDefaults(acCurDb)
            acDBText.HorizontalMode = TextHorizontalMode.TextCenter
            acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
            acDBText.AlignmentPoint = acPt3d2
            acDBText.Rotation = 0.0
            acDBText.Height = 0.25 * SC
            acDBText.WidthFactor = 0.8
            acDBText.TextString = "NAZIV OBJEKTA"
            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            acDBText = New DBText()
            acDBText.SetDatabaseDefaults(acCurDb)
            acDBText.HorizontalMode = TextHorizontalMode.TextCenter
            acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
            acDBText.AlignmentPoint = acPt3d3
            acDBText.Rotation = 0.0
            acDBText.Height = 0.25 * SC
            acDBText.WidthFactor = 0.8
            acDBText.TextString = "PROMJER OBJEKTA"
            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            acDBText = New DBText()
            acDBText.SetDatabaseDefaults(acCurDb)
            acDBText.HorizontalMode = TextHorizontalMode.TextCenter
            acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
            acDBText.AlignmentPoint = acPt3d4
            acDBText.Rotation = 0.0
            acDBText.Height = 0.25 * SC
            acDBText.WidthFactor = 0.8
            acDBText.TextString = "MATERIJAL"
            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            acDBText = New DBText()
            acDBText.SetDatabaseDefaults(acCurDb)
            acDBText.HorizontalMode = TextHorizontalMode.TextCenter
            acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
            acDBText.AlignmentPoint = acPt3d5
            acDBText.Rotation = 0.0
            acDBText.Height = 0.25 * SC
            acDBText.WidthFactor = 0.8
            acDBText.TextString = "TIP KANALIZACIJE"
            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            acDBText = New DBText()
            acDBText.SetDatabaseDefaults(acCurDb)
            acDBText.HorizontalMode = TextHorizontalMode.TextCenter
            acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
            acDBText.AlignmentPoint = acPt3d6
            acDBText.Rotation = 0.0
            acDBText.Height = 0.25 * SC
            acDBText.WidthFactor = 0.8
            acDBText.TextString = "PROIZVODAC"
            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            ' The last header cell holds two texts on the same anchor. This one uses TextBottom
            ' and sits above the centre line; the next uses TextTop and sits below it, giving a
            ' two-line heading centred in the cell.
            acDBText = New DBText()
            acDBText.SetDatabaseDefaults(acCurDb)
            acDBText.HorizontalMode = TextHorizontalMode.TextCenter
            acDBText.VerticalMode = TextVerticalMode.TextBottom
            acDBText.AlignmentPoint = acPt3d7
            acDBText.Rotation = 0.0
            acDBText.Height = 0.25 * SC
            acDBText.WidthFactor = 0.8
            acDBText.TextString = "BROJ OBJEKATA"
            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            acDBText = New DBText()
            acDBText.SetDatabaseDefaults(acCurDb)
            acDBText.HorizontalMode = TextHorizontalMode.TextCenter
            acDBText.VerticalMode = TextVerticalMode.TextTop
            acDBText.AlignmentPoint = acPt3d7
            acDBText.Rotation = 0.0
            acDBText.Height = 0.25 * SC
            acDBText.WidthFactor = 0.8
            acDBText.TextString = "DULJINA CIJEVI[m]"
            acBlkTblRec.AppendEntity(acDBText)
            acTrans.AddNewlyCreatedDBObject(acDBText, True)

            ' The row cursors start at the seven header bottom corners, at X offsets 0, 400, 800,
            ' 1200, 1600, 2000 and 2400. Each pass moves all seven down by one row height.
            acPt3dRow1 = acPt3d90_180
            acPt3dRow2 = acPt3d90_270
            acPt3dRow3 = acPt3d180_0
            acPt3dRow4 = acPt3d180_90
            acPt3dRow5 = acPt3d180_180
            acPt3dRow6 = acPt3d180_270
            acPt3dRow7 = acPt3d270_0
            ' The loop runs to RowCount - 2, so the grid's last row is never drawn. With no rows
            ' or a single row the body does not run and only the header is committed.
            For ii As Integer = 0 To DataGridView1.RowCount - 2
                ' The Next points lie 1*SC below the current cursors and mark this row's bottom
                ' corners.
                acPt3dNext1 = PolarPoint(acPt3dRow1, 4.71238898, 1 * SC)
                acPt3dNext2 = PolarPoint(acPt3dRow2, 4.71238898, 1 * SC)
                acPt3dNext3 = PolarPoint(acPt3dRow3, 4.71238898, 1 * SC)
                acPt3dNext4 = PolarPoint(acPt3dRow4, 4.71238898, 1 * SC)
                acPt3dNext5 = PolarPoint(acPt3dRow5, 4.71238898, 1 * SC)
                acPt3dNext6 = PolarPoint(acPt3dRow6, 4.71238898, 1 * SC)
                acPt3dNext7 = PolarPoint(acPt3dRow7, 4.71238898, 1 * SC)

                ' Lines alternate between a vertical from a current corner to the point below it
                ' and the bottom segment between two neighbouring lower corners. The tops of the
                ' first five cells are not drawn here; the header's or the previous row's bottom
                ' edge already forms them.
                acLine = New Line(acPt3dRow1, acPt3dNext1)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dNext1, acPt3dNext2)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dRow2, acPt3dNext2)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dNext2, acPt3dNext3)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dRow3, acPt3dNext3)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dNext3, acPt3dNext4)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dRow4, acPt3dNext4)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dNext4, acPt3dNext5)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dRow5, acPt3dNext5)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dNext5, acPt3dNext6)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dRow6, acPt3dNext6)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' Right border of the row at X+2400. With the two lines that follow, it closes the
                ' sixth cell.
                acLine = New Line(acPt3dRow7, acPt3dNext7)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dRow6, acPt3dRow7)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(acPt3dNext6, acPt3dNext7)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' Cell text anchor: 0.5*SC down and 2*SC right of the row's left corner. In the
                ' first row with SC = 100 that is (200, -250) from P, which is 200 of header plus
                ' 50, the centre of the first 400-by-100 cell.
                Dim acPt3dV1 As Point3d = PolarPoint(PolarPoint(acPt3dRow1, 4.71238898, 0.5 * SC), 0, 2 * SC)
                acDBText = New DBText()
                acDBText.SetDatabaseDefaults(acCurDb)
                acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                acDBText.AlignmentPoint = acPt3dV1
                acDBText.Rotation = 0.0
                acDBText.Height = 0.2 * SC
                acDBText.WidthFactor = 0.8
                ' Cells(0) to Cells(5) follow the order the columns were added: Column1, Column2,
                ' Column6, Column3, Column4, Column5. That order matches the header. A Nothing
                ' value in any of these cells is drawn as empty text.
                acDBText.TextString = (Convert.ToString(DataGridView1.Rows(ii).Cells(0).Value))
                acBlkTblRec.AppendEntity(acDBText)
                acTrans.AddNewlyCreatedDBObject(acDBText, True)

                ' Each next anchor is 4*SC to the right, so V1 to V6 sit at X offsets 200, 600,
                ' 1000, 1400, 1800 and 2200, the centres of the six columns.
                Dim acPt3dV2 As Point3d = PolarPoint(acPt3dV1, 0, 4 * SC)
                acDBText = New DBText()
                acDBText.SetDatabaseDefaults(acCurDb)
                acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                acDBText.AlignmentPoint = acPt3dV2
                acDBText.Rotation = 0.0
                acDBText.Height = 0.2 * SC
                acDBText.WidthFactor = 0.8
                acDBText.TextString = (Convert.ToString(DataGridView1.Rows(ii).Cells(1).Value))
                acBlkTblRec.AppendEntity(acDBText)
                acTrans.AddNewlyCreatedDBObject(acDBText, True)

                Dim acPt3dV3 As Point3d = PolarPoint(acPt3dV2, 0, 4 * SC)
                acDBText = New DBText()
                acDBText.SetDatabaseDefaults(acCurDb)
                acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                acDBText.AlignmentPoint = acPt3dV3
                acDBText.Rotation = 0.0
                acDBText.Height = 0.2 * SC
                acDBText.WidthFactor = 0.8
                acDBText.TextString = (Convert.ToString(DataGridView1.Rows(ii).Cells(2).Value))
                acBlkTblRec.AppendEntity(acDBText)
                acTrans.AddNewlyCreatedDBObject(acDBText, True)

                Dim acPt3dV4 As Point3d = PolarPoint(acPt3dV3, 0, 4 * SC)
                acDBText = New DBText()
                acDBText.SetDatabaseDefaults(acCurDb)
                acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                acDBText.AlignmentPoint = acPt3dV4
                acDBText.Rotation = 0.0
                acDBText.Height = 0.2 * SC
                acDBText.WidthFactor = 0.8
                acDBText.TextString = (Convert.ToString(DataGridView1.Rows(ii).Cells(3).Value))
                acBlkTblRec.AppendEntity(acDBText)
                acTrans.AddNewlyCreatedDBObject(acDBText, True)

                Dim acPt3dV5 As Point3d = PolarPoint(acPt3dV4, 0, 4 * SC)
                acDBText = New DBText()
                acDBText.SetDatabaseDefaults(acCurDb)
                acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                acDBText.AlignmentPoint = acPt3dV5
                acDBText.Rotation = 0.0
                acDBText.Height = 0.2 * SC
                acDBText.WidthFactor = 0.8
                acDBText.TextString = (Convert.ToString(DataGridView1.Rows(ii).Cells(4).Value))
                acBlkTblRec.AppendEntity(acDBText)
                acTrans.AddNewlyCreatedDBObject(acDBText, True)

                Dim acPt3dV6 As Point3d = PolarPoint(acPt3dV5, 0, 4 * SC)
                acDBText = New DBText()
                acDBText.SetDatabaseDefaults(acCurDb)
                acDBText.HorizontalMode = TextHorizontalMode.TextCenter
                acDBText.VerticalMode = TextVerticalMode.TextVerticalMid
                acDBText.AlignmentPoint = acPt3dV6
                acDBText.Rotation = 0.0
                acDBText.Height = 0.2 * SC
                acDBText.WidthFactor = 0.8
                ' This is the column whose dots were turned into commas at load, as long as the
                ' row was present then.
                acDBText.TextString = (Convert.ToString(DataGridView1.Rows(ii).Cells(5).Value))
                acBlkTblRec.AppendEntity(acDBText)
                acTrans.AddNewlyCreatedDBObject(acDBText, True)

                ' The lower corners become the next row's upper corners. With SC = 100 the second
                ' row starts at depth 300 and its text anchors sit at depth 350.
                acPt3dRow1 = acPt3dNext1
                acPt3dRow2 = acPt3dNext2
                acPt3dRow3 = acPt3dNext3
                acPt3dRow4 = acPt3dNext4
                acPt3dRow5 = acPt3dNext5
                acPt3dRow6 = acPt3dNext6
                acPt3dRow7 = acPt3dNext7
            Next

            ' Commit writes all the lines and texts to model space together. The transaction is
            ' disposed here and again by End Using.
            acTrans.Commit()
            acTrans.Dispose()

        End Using

        ' Close is reached only after a committed draw; the Esc path returned earlier with the
        ' form just hidden.
        Close()

    End Sub

    ''' <summary>
    ''' Shown is raised after the form is first displayed, so the images and placement below are
    ''' applied to a form that is already visible.
    ''' </summary>
    Private Sub Form10_b_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim Slika As Image = My.Resources.zatvori
        ' ResizeImageForButton receives the resource image, the target button and 30. The returned
        ' image is centred on the button and placed before its text.
        Button1.Image = ResizeImageForButton(Slika, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim Slika2 As Image = My.Resources.crtaj
        Button2.Image = ResizeImageForButton(Slika2, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        '' POZICIONIRANJE FORME NA ODREDJENI MONITOR
        Dim monitor As Windows.Forms.Screen
        ' This default is kept when the registry has no ESSmonitor value. A screen is chosen only
        ' if its DeviceName equals SName exactly; otherwise the form stays where it was shown.
        Dim SName = "0"

        ' Registry.GetValue returns the given default, here Nothing, when the value is missing,
        ' and Nothing when the key is missing, so both cases leave SName at "0". The value is read
        ' a second time for the assignment.
        If GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            SName = GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing)
        End If

        ' The first screen whose DeviceName matches is used, and the loop stops there.
        For Each monitor In Windows.Forms.Screen.AllScreens
            If monitor.DeviceName.ToString() = SName Then

                Me.StartPosition = FormStartPosition.Manual
                '' pozicioniranje na sredinu zadanog monitora
                Dim FormTop As Integer = (monitor.WorkingArea.Height / 2) - (Me.Height / 2)
                ' "/" divides as Double and the result is rounded to Integer on assignment, with
                ' halves going to the even number. For example, a working area 1920 wide and a
                ' form 1135 wide give 960 - 567.5 = 392.5, stored as 392. Both offsets are added
                ' to WorkingArea.Location, the working area's top-left corner.
                Dim FormLeft As Integer = (monitor.WorkingArea.Width / 2) - (Me.Width / 2)
                ' WorkingArea leaves out the taskbar, and its Location is in virtual-desktop
                ' coordinates. The same offsets therefore centre the form on a monitor to the left
                ' of or above the primary one, where the coordinates are negative.
                Me.Location = monitor.WorkingArea.Location + New Point(FormLeft, FormTop)
                Exit For
            End If

        Next

        ' Removes the title-bar buttons, including close, once the form is on screen.
        Me.ControlBox = False
    End Sub
End Class
