' Turns the rows typed into a six-column grid into a table drawn in the active ZwCAD drawing. When
' the form loads, dots in the sixth column become commas; when it is shown, the buttons get icons
' and the form is centred on the monitor named in the registry, if one matches. The draw button
' hides the form and asks for the table's top-left corner. Inside one transaction it then adds a
' header row of lines and captions to model space, followed by one bordered row of text per grid
' row, each placed below the last. Every size comes from one scale factor, so changing it resizes
' the whole table together.
Imports System.ComponentModel
Imports ZwSoft.ZwCAD.ApplicationServices
Imports ZwSoft.ZwCAD.DatabaseServices
Imports ZwSoft.ZwCAD.EditorInput
Imports ZwSoft.ZwCAD.Geometry
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.Remoting.Messaging
Imports ZwSoft.ZwCAD.Runtime

''' <summary>
''' Dialog whose grid supplies six cells per row for the six table columns; its handlers share no
''' fields of their own, only the grid and the two buttons.
''' </summary>
Public Class Form10_b
    Private Sub Button1_Click(sender As Object,
                              e As EventArgs) Handles Button1.Click

        ' Hide keeps the form instance and its grid contents alive, so a later Show returns with
        ' the same rows, unlike the draw button, which closes the form once drawing commits.
        Me.Hide()


    End Sub

    Private Sub Form10_b_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' Errors are ignored for the whole loop, so a cell whose value cannot be compared or has
        ' no Replace method does not stop the remaining rows from being processed.
        On Error Resume Next

        ' Unlike the drawing loop, this bound includes the grid's last row.
        For i As Integer = 0 To DataGridView1.Rows.Count() - 1
            If DataGridView1.Rows(i).Cells(5).Value <> System.VariantType.Empty Or
                DataGridView1.Rows(i).Cells(5).Value <> "" Then
                ' Turns the decimal point in the sixth column into a comma, so a length typed as
                ' 12.5 is stored and later drawn as 12,5; the call is late-bound on the cell's
                ' Object value.
                DataGridView1.Rows(i).Cells(5).Value = DataGridView1.Rows(i).Cells(5).Value.Replace(".", ",")
            End If
        Next


    End Sub

    ''' <summary>
    ''' Draws the table and closes the form, in a fixed order: focus, hide, point prompt, header
    ''' lines, header captions, data rows, commit.
    ''' </summary>
    Private Sub Button2_Click(sender As Object,
                              e As EventArgs) Handles Button2.Click
        On Error Resume Next
        ' Focus moves to the ZwCAD main window before the point prompt below, so the pick is made
        ' in the drawing rather than on this form; errors from here on are ignored for the rest of
        ' the handler.
        Call SetFocus(ZwSoft.ZwCAD.ApplicationServices.Application.MainWindow.Handle)

        Dim acDoc As Document = Application.DocumentManager.MdiActiveDocument
        Dim acCurDb As Database = acDoc.Database


        ' Scale factor for every size in the table: columns are 4*SF wide, the header 2*SF tall,
        ' data rows 1*SF tall, captions 0.25*SF high and cell text 0.2*SF high, so with 100 a
        ' column is 400 drawing units wide.
        Dim SF As Integer = 100

        ' The form is hidden before the prompt so it does not cover the drawing while the user
        ' picks a point.
        Me.Hide()

        ' All lines and texts are added through this one transaction and become part of the
        ' drawing only when it is committed at the end; leaving the Using without Commit discards
        ' them.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()


            '-------------------------------------------------------------
            'definiranje table.tabla 

            Dim acBlkTbl As BlockTable
            acBlkTbl =
                acTrans.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

            Dim acBlkTblRec As BlockTableRecord
            ' Model space is opened for write because every entity below is appended to it.
            acBlkTblRec =
                acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

            Dim acLine As Line

            '-------------------------------------------------------------
            'unos tocaka za tacku umetanja tocke tablice


            Dim acPtRes As PromptPointResult

            Dim acPtOpt As New PromptPointOptions("")

            acPtOpt.Message = vbLf & "Oznacite gornju lijevu tocku tablice (ili pritisnite ESC za izlaz): "

            ' Only a Cancel status ends the command below; for any other status the code carries
            ' on with the returned point.
            acPtRes = acDoc.Editor.GetPoint(acPtOpt)

            Dim tocka2 As Point3d = acPtRes.Value

            ' The picked point is flattened to Z = 0, so the whole table lies in the XY plane even
            ' if the pick had an elevation.
            Dim tocka1 As Point3d = (New Point3d(tocka2.X, tocka2.Y, 0))

            ' Disposing the transaction without a commit discards it; nothing has been added to
            ' the drawing yet at this point.
            If acPtRes.Status = PromptStatus.Cancel Then
                acTrans.Dispose()
                Exit Sub
            End If

            ' PolarPoint is used throughout with angle 0 for steps along a row and 4.71238898
            ' (3π/2 radians, straight down) for steps down a column; tocka1 and tocka3 to tocka8
            ' are the seven column edges on the top line, 4*SF apart, giving six columns 2400
            ' units wide in total at SF = 100.
            Dim tocka3 As Point3d = PolarPoint(tocka1, 0, (4 * SF))
            acLine = New Line(tocka1, tocka3)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim tocka4 As Point3d = PolarPoint(tocka3, 0, (4 * SF))
            acLine = New Line(tocka3, tocka4)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim tocka5 As Point3d = PolarPoint(tocka4, 0, (4 * SF))
            acLine = New Line(tocka4, tocka5)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim tocka6 As Point3d = PolarPoint(tocka5, 0, (4 * SF))
            acLine = New Line(tocka5, tocka6)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' tocka7 and tocka8 are both computed before the sixth column's top segment is drawn;
            ' tocka8 becomes the right edge of the table.
            Dim tocka7 As Point3d = PolarPoint(tocka6, 0, (4 * SF))
            Dim tocka8 As Point3d = PolarPoint(tocka7, 0, (4 * SF))

            acLine = New Line(tocka6, tocka7)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' The header row's lower corners, tocka9 to tocka15, lie 2*SF below each top edge
            ' point; the vertical lines drawn from here, followed by the bottom segments, close
            ' six header cells.
            Dim tocka9 As Point3d = PolarPoint(tocka1, 4.71238898, (2 * SF))
            acLine = New Line(tocka1, tocka9)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim tocka10 As Point3d = PolarPoint(tocka3, 4.71238898, (2 * SF))
            acLine = New Line(tocka3, tocka10)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim tocka11 As Point3d = PolarPoint(tocka4, 4.71238898, (2 * SF))
            acLine = New Line(tocka4, tocka11)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim tocka12 As Point3d = PolarPoint(tocka5, 4.71238898, (2 * SF))
            acLine = New Line(tocka5, tocka12)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim tocka13 As Point3d = PolarPoint(tocka6, 4.71238898, (2 * SF))
            acLine = New Line(tocka6, tocka13)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            Dim tocka14 As Point3d = PolarPoint(tocka7, 4.71238898, (2 * SF))
            Dim tocka15 As Point3d = PolarPoint(tocka8, 4.71238898, (2 * SF))

            ' Top segment of the sixth column, drawn once its lower corners exist, followed by
            ' that column's bottom edge and both of its side edges.
            acLine = New Line(tocka7, tocka8)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(tocka14, tocka15)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(tocka8, tocka15)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(tocka7, tocka14)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' Bottom edge of the header, drawn left to right from tocka9 to tocka14; the last
            ' piece, tocka14 to tocka15, was drawn above with the sixth column.
            acLine = New Line(tocka9, tocka10)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(tocka10, tocka11)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(tocka11, tocka12)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(tocka12, tocka13)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            acLine = New Line(tocka13, tocka14)
            acLine.SetDatabaseDefaults(acCurDb)
            acLine.Visible = True
            acBlkTblRec.AppendEntity(acLine)
            acTrans.AddNewlyCreatedDBObject(acLine, True)

            ' tocka16 is the left edge at the header's vertical middle, 1*SF down; tocka17 to
            ' tocka22 are the six column centres on that line, the first 2*SF in and the rest 4*SF
            ' apart. Example: a pick at (1000, 5000) gives centres at x 1200, 1600, 2000, 2400,
            ' 2800 and 3200, all at y 4900.
            Dim tocka16 As Point3d = PolarPoint(tocka1, 4.71238898, (1 * SF))
            Dim tocka17 As Point3d = PolarPoint(tocka16, 0, (2 * SF))
            Dim tocka18 As Point3d = PolarPoint(tocka17, 0, (4 * SF))
            Dim tocka19 As Point3d = PolarPoint(tocka18, 0, (4 * SF))
            Dim tocka20 As Point3d = PolarPoint(tocka19, 0, (4 * SF))
            Dim tocka21 As Point3d = PolarPoint(tocka20, 0, (4 * SF))
            Dim tocka22 As Point3d = PolarPoint(tocka21, 0, (4 * SF))

            '--------------------------------------------------------------

            Dim acText As DBText

            'text

            acText = New DBText()
            acText.SetDatabaseDefaults(acCurDb)

            ' Centre and middle alignment put the middle of the caption exactly on the alignment
            ' point, so each caption stays centred in its cell whatever its length.
            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            acText.AlignmentPoint = tocka17
            acText.Rotation = 0
            acText.Height = 0.25 * SF
            acText.WidthFactor = 0.8
            acText.TextString = "NAZIV OBJEKTA"

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acText = New DBText()
            acText.SetDatabaseDefaults(acCurDb)

            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            acText.AlignmentPoint = tocka18
            acText.Rotation = 0
            acText.Height = 0.25 * SF
            acText.WidthFactor = 0.8
            acText.TextString = "PROMJER OBJEKTA"

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acText = New DBText()
            acText.SetDatabaseDefaults(acCurDb)

            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            acText.AlignmentPoint = tocka19
            acText.Rotation = 0
            acText.Height = 0.25 * SF
            acText.WidthFactor = 0.8
            acText.TextString = "MATERIJAL"

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acText = New DBText()
            acText.SetDatabaseDefaults(acCurDb)

            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            acText.AlignmentPoint = tocka20
            acText.Rotation = 0
            acText.Height = 0.25 * SF
            acText.WidthFactor = 0.8
            acText.TextString = "TIP KANALIZACIJE"

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acText = New DBText()
            acText.SetDatabaseDefaults(acCurDb)

            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextVerticalMid
            acText.AlignmentPoint = tocka21
            acText.Rotation = 0
            acText.Height = 0.25 * SF
            acText.WidthFactor = 0.8
            acText.TextString = "PROIZVODAC"

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acText = New DBText()
            acText.SetDatabaseDefaults(acCurDb)

            acText.HorizontalMode = TextHorizontalMode.TextCenter
            ' The sixth cell holds two captions at the same point: this one is bottom-aligned so
            ' it sits above the cell's midline, and the next one is top-aligned so it sits below
            ' it.
            acText.VerticalMode = TextVerticalMode.TextBottom
            acText.AlignmentPoint = tocka22
            acText.Rotation = 0
            acText.Height = 0.25 * SF
            acText.WidthFactor = 0.8
            acText.TextString = "BROJ OBJEKATA"

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            acText = New DBText()
            acText.SetDatabaseDefaults(acCurDb)

            acText.HorizontalMode = TextHorizontalMode.TextCenter
            acText.VerticalMode = TextVerticalMode.TextTop
            acText.AlignmentPoint = tocka22
            acText.Rotation = 0
            acText.Height = 0.25 * SF
            acText.WidthFactor = 0.8
            acText.TextString = "DULJINA CIJEVI[m]"

            acBlkTblRec.AppendEntity(acText)
            acTrans.AddNewlyCreatedDBObject(acText, True)

            '------------------------------------------------------------------
            'Crtanje linija

            Dim tockag As Point3d = tocka9
            ' These seven points track the bottom corners of the most recently drawn row, starting
            ' at the header's bottom edge; the loop replaces them on each pass so that rows stack
            ' downward.
            Dim tockaa As Point3d = tocka10
            Dim tockad As Point3d = tocka11
            Dim tockas As Point3d = tocka12
            Dim tockaq As Point3d = tocka13
            Dim tockaf As Point3d = tocka14
            Dim tockah As Point3d = tocka15

            Dim t As Integer

            ' RowCount - 2 leaves out the grid's last row, which is the blank new-row entry when
            ' the grid lets users add rows. With three filled rows plus that entry, t runs from 0
            ' to 2 and the table ends 3*SF below the header.
            For t = 0 To DataGridView1.RowCount - 2
                ' The new row's bottom corners lie 1*SF below the current ones; with the pick at
                ' (1000, 5000), the first data row spans y 4800 to 4700 and the third ends at
                ' 4500.
                Dim tocka23 As Point3d = PolarPoint(tockag, 4.71238898, (1 * SF))
                Dim tocka24 As Point3d = PolarPoint(tockaa, 4.71238898, (1 * SF))
                Dim tocka25 As Point3d = PolarPoint(tockad, 4.71238898, (1 * SF))
                Dim tocka26 As Point3d = PolarPoint(tockas, 4.71238898, (1 * SF))
                Dim tocka27 As Point3d = PolarPoint(tockaq, 4.71238898, (1 * SF))
                Dim tocka28 As Point3d = PolarPoint(tockaf, 4.71238898, (1 * SF))
                Dim tocka29 As Point3d = PolarPoint(tockah, 4.71238898, (1 * SF))

                ' Each row draws only its side and bottom edges, because its top edge is the
                ' bottom of the previous row or of the header; the sixth column's top edge is
                ' drawn again below.
                acLine = New Line(tockag, tocka23)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tocka23, tocka24)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tockaa, tocka24)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tocka24, tocka25)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tockad, tocka25)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tocka25, tocka26)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tockas, tocka26)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tocka26, tocka27)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tockaq, tocka27)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tocka27, tocka28)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tockaf, tocka28)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tockah, tocka29)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tockaf, tockah)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                acLine = New Line(tocka28, tocka29)
                acLine.SetDatabaseDefaults(acCurDb)
                acLine.Visible = True
                acBlkTblRec.AppendEntity(acLine)
                acTrans.AddNewlyCreatedDBObject(acLine, True)

                ' Cell text sits on the row's vertical middle, 0.5*SF below its top, at the same
                ' column centres as the captions: the first 2*SF in, then each one 4*SF further
                ' along.
                Dim tocka30 As Point3d = PolarPoint(tockag, 4.71238898, (0.5 * SF))
                Dim tocka31 As Point3d = PolarPoint(tocka30, 0, (2 * SF))

                acText = New DBText()
                acText.SetDatabaseDefaults(acCurDb)

                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.VerticalMode = TextVerticalMode.TextVerticalMid
                acText.AlignmentPoint = tocka31
                acText.Rotation = 0
                acText.Height = 0.2 * SF
                acText.WidthFactor = 0.8
                ' Cells 0 to 5 fill columns one to six in order. A cell with no value fails on
                ' ToString; under On Error Resume Next that assignment is skipped, and the text
                ' entity is still appended with whatever string it already had.
                acText.TextString = DataGridView1.Rows(t).Cells(0).Value.ToString

                acBlkTblRec.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)

                Dim tocka32 As Point3d = PolarPoint(tocka31, 0, (4 * SF))

                acText = New DBText()
                acText.SetDatabaseDefaults(acCurDb)

                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.VerticalMode = TextVerticalMode.TextVerticalMid
                acText.AlignmentPoint = tocka32
                acText.Rotation = 0
                acText.Height = 0.2 * SF
                acText.WidthFactor = 0.8
                acText.TextString = DataGridView1.Rows(t).Cells(1).Value.ToString

                acBlkTblRec.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)

                Dim tocka33 As Point3d = PolarPoint(tocka32, 0, (4 * SF))

                acText = New DBText()
                acText.SetDatabaseDefaults(acCurDb)

                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.VerticalMode = TextVerticalMode.TextVerticalMid
                acText.AlignmentPoint = tocka33
                acText.Rotation = 0
                acText.Height = 0.2 * SF
                acText.WidthFactor = 0.8
                acText.TextString = DataGridView1.Rows(t).Cells(2).Value.ToString

                acBlkTblRec.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)

                Dim tocka34 As Point3d = PolarPoint(tocka33, 0, (4 * SF))

                acText = New DBText()
                acText.SetDatabaseDefaults(acCurDb)

                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.VerticalMode = TextVerticalMode.TextVerticalMid
                acText.AlignmentPoint = tocka34
                acText.Rotation = 0
                acText.Height = 0.2 * SF
                acText.WidthFactor = 0.8
                acText.TextString = DataGridView1.Rows(t).Cells(3).Value.ToString

                acBlkTblRec.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)

                Dim tocka35 As Point3d = PolarPoint(tocka34, 0, (4 * SF))

                acText = New DBText()
                acText.SetDatabaseDefaults(acCurDb)

                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.VerticalMode = TextVerticalMode.TextVerticalMid
                acText.AlignmentPoint = tocka35
                acText.Rotation = 0
                acText.Height = 0.2 * SF
                acText.WidthFactor = 0.8
                acText.TextString = DataGridView1.Rows(t).Cells(4).Value.ToString

                acBlkTblRec.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)

                Dim tocka36 As Point3d = PolarPoint(tocka35, 0, (4 * SF))

                acText = New DBText()
                acText.SetDatabaseDefaults(acCurDb)

                acText.HorizontalMode = TextHorizontalMode.TextCenter
                acText.VerticalMode = TextVerticalMode.TextVerticalMid
                acText.AlignmentPoint = tocka36
                acText.Rotation = 0
                acText.Height = 0.2 * SF
                acText.WidthFactor = 0.8
                ' This is the cell whose dots were turned into commas when the form loaded.
                acText.TextString = DataGridView1.Rows(t).Cells(5).Value.ToString

                acBlkTblRec.AppendEntity(acText)
                acTrans.AddNewlyCreatedDBObject(acText, True)

                ' Moving the tracked corners to this row's bottom makes the next pass draw
                ' directly beneath it.
                tockag = tocka23
                tockaa = tocka24
                tockad = tocka25
                tockas = tocka26
                tockaq = tocka27
                tockaf = tocka28
                tockah = tocka29

            Next t

            ' Commit adds every line and text to model space at once; the Using block then
            ' disposes the transaction as well.
            acTrans.Commit()
            acTrans.Dispose()

        End Using

        ' Closing after the commit ends this form instance, so the grid rows are not kept for
        ' another run, unlike hiding with the first button.
        Me.Close()

    End Sub

    Private Sub Form10_b_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        Dim img_ As System.Drawing.Image
        img_ = My.Resources.zatvori
        ' Both button icons are scaled through ResizeImageForButton with 30 and placed before the
        ' button text.
        Button1.Image = ResizeImageForButton(img_, Button1, 30)
        Button1.ImageAlign = ContentAlignment.MiddleCenter
        Button1.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim img2_ As System.Drawing.Image
        img2_ = My.Resources.crtaj
        Button2.Image = ResizeImageForButton(img2_, Button2, 30)
        Button2.ImageAlign = ContentAlignment.MiddleCenter
        Button2.TextImageRelation = TextImageRelation.ImageBeforeText

        Dim s As Screen
        Dim thisScreen As String = "0"
        ' The registry value names the monitor to use. Registry.GetValue returns Nothing when the
        ' key or value is absent, which leaves thisScreen at "0"; that normally matches no device
        ' name, so the form keeps its default position.
        If Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing) IsNot Nothing Then
            thisScreen = CStr(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\ESSmonitor", "ESSmonitor", Nothing))
        End If
        For Each s In Screen.AllScreens
            ' Matching is an exact string comparison against the screen's device name.
            If s.DeviceName.ToString() = thisScreen Then

                Me.StartPosition = FormStartPosition.Manual

                ' The offsets centre the form inside the working area: a 1920x1040 working area
                ' and a 600x400 form give X = 660 and Y = 320.
                Dim Y As Integer = CInt((s.WorkingArea.Height / 2) - (Me.Height / 2))
                Dim X As Integer = CInt((s.WorkingArea.Width / 2) - (Me.Width / 2))

                ' The offset is added to the screen's working area origin so that it lands on that
                ' monitor and not on the primary one.
                Me.Location = s.WorkingArea.Location + New Point(X, Y)

                ' The first matching screen wins and the search stops.
                Exit Sub
            End If
        Next s

    End Sub
End Class
