' Lets the user pick a point while a preview of nine concentric circles follows the cursor.
' StartJig runs the editor's drag loop. During it, Sampler reads each cursor point, flattens it to
' Z = 0 and stores it in tocka_ubacaja, and WorldDraw redraws the circles around that stored
' point. When dragging ends, the preview entities are disposed and crt_ident records whether a
' point was accepted (1) or not (0).
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class insertBlock
    Inherits DrawJig


    ''' <summary>
    ''' Last sampled point, compared with each new sample so that small moves skip a redraw; it
    ''' starts at the origin.
    ''' </summary>
    Private BasePt As Point3d
    Dim myPR As PromptPointResult
    Dim myLine_p As New Line
    Dim CIR1 As New Circle
    Dim CIR_C1 As New Circle
    Dim CIR_C2 As New Circle
    Dim CIR_C3 As New Circle
    Dim CIR_C4 As New Circle
    Dim CIR_C5 As New Circle
    Dim CIR_C6 As New Circle
    Dim CIR_C7 As New Circle
    Dim CIR_C8 As New Circle
    Dim CIR_C9 As New Circle
    Dim MELREMEXText1 As New DBText
    Dim MELREMEXText2 As New DBText
    Public Function StartJig() As PromptPointResult
        Dim myEditor As Editor
        myEditor = Application.DocumentManager.MdiActiveDocument.Editor

        Try
            ' Drag calls Sampler and WorldDraw repeatedly until the user picks a point, cancels or
            ' presses Enter.
            myPR = myEditor.Drag(Me)
        Finally
            ' Runs even if Drag throws, because the entities only serve the preview.
            DisposeEntities()
        End Try

        ' The loop returns on its first pass, so it acts as an If: an OK status sets crt_ident to
        ' 1 and returns, and any other status falls through and sets it to 0.
        Do While myPR.Status = PromptStatus.OK
            crt_ident = 1
            Return myPR
        Loop
        crt_ident = 0
        StartJig = myPR
    End Function

    Private Sub DisposeEntities()
        For Each ent As Entity In New Entity() {myLine_p, CIR1, CIR_C1, CIR_C2, CIR_C3, CIR_C4, CIR_C5, CIR_C6, CIR_C7, CIR_C8, CIR_C9, MELREMEXText1, MELREMEXText2}
            ent.Dispose()
        Next
    End Sub

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim opts As New JigPromptPointOptions("Oznaci tocku :")
        ' With NullResponseAccepted, Enter ends the prompt with a non-OK status, which the check
        ' below turns into Cancel.
        opts.UserInputControls = (Autodesk.AutoCAD.EditorInput.UserInputControls.Accept3dCoordinates Or Autodesk.AutoCAD.EditorInput.UserInputControls.NullResponseAccepted)
        Dim res As PromptPointResult
        res = prompts.AcquirePoint(opts)
        If res.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        End If
        ' A move under 0.01 counts as the same point, and NoChange keeps WorldDraw from running
        ' again.
        If res.Value.IsEqualTo(BasePt, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        Else
            BasePt = res.Value
            ' Z is dropped so that the circles lie in the XY plane even when a 3D coordinate is
            ' typed.
            BasePt = New Point3d(BasePt.X, BasePt.Y, 0)
            tocka_ubacaja = BasePt
            Return SamplerStatus.OK
        End If
    End Function

    Protected Overrides Function WorldDraw(draw As Autodesk.AutoCAD.GraphicsInterface.WorldDraw) As Boolean
        ' Outer radius, which the following circles divide by 1.2 through 5, for example 1.6/1.2 ≈
        ' 1.333 down to 1.6/5 = 0.32.
        Dim polumjer As Double = 1.6
        ' Reads the shared point that Sampler has just set, which equals BasePt.
        Dim tocka_p As Point3d = tocka_ubacaja
        With CIR_C1
            .Center = tocka_p
            .Radius = polumjer
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C1)
        With CIR_C2
            .Center = tocka_p
            .Radius = polumjer / 1.2
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C2)
        With CIR_C3
            .Center = tocka_p
            .Radius = polumjer / 1.4
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C3)

        With CIR_C4
            .Center = tocka_p
            .Radius = polumjer / 1.6
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C4)
        With CIR_C5
            .Center = tocka_p
            .Radius = polumjer / 1.8
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C5)
        With CIR_C6
            .Center = tocka_p
            .Radius = polumjer / 2
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C6)
        With CIR_C7
            .Center = tocka_p
            .Radius = polumjer / 3
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C7)
        With CIR_C8
            .Center = tocka_p
            .Radius = polumjer / 4
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C8)
        With CIR_C9
            .Center = tocka_p
            .Radius = polumjer / 5
            .ColorIndex = 111
        End With
        draw.Geometry.Draw(CIR_C9)
        ' Returning True signals that drawing is complete, so no per-viewport drawing pass is
        ' requested.
        Return True
    End Function

End Class
