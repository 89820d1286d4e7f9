Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Internal
Imports Exception = Autodesk.AutoCAD.Runtime.Exception

Public Class crtanje_cijevi_class

    Inherits DrawJig 'Drawing jig defines what settings to use when capturing the input and how to draw the entity as the user moves the mouse 
    Private BasePt As Point3d 'Object to place coordinates in 
    Private myPR As PromptPointResult 'Used as the general return object from the Jig operation
    Public Function StartJig() As PromptPointResult
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        myPR = ed.Drag(Me)
        Do
            Select Case myPR.Status
                Case PromptStatus.OK
                    ' identifikator_cijevi is 1 only on OK. Cancel or Enter leaves it 0.
                    identifikator_cijevi = 1
                    Return myPR
            End Select
        Loop While (myPR.Status = PromptStatus.OK)
        identifikator_cijevi = 0
        Return myPR
    End Function
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus  'SAMPLE THROUGHPUT THE DRAG SEQUENCE 
        Dim opts As New JigPromptPointOptions("Oznacite drugu tocku :")
        opts.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted
        Dim TempPR As PromptPointResult = prompts.AcquirePoint(opts)
        ' Cursor moves under 0.01 return NoChange, so the preview is not redrawn for jitter.
        If TempPR.Value.IsEqualTo(BasePt, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        Else
            BasePt = TempPR.Value
            If mypalleteWD.CheckBox1.Checked = True Then vrati_tocku_cijevi = New Point3d(BasePt.X, BasePt.Y, prva_tocka_cijevi.Z)
            ' Keeps the first point's X and takes Y and Z from the cursor. Runs after the
            ' CheckBox1 line, so it wins if both are checked. If neither is checked, the previous
            ' point stays.
            If mypalleteWD.CheckBox2.Checked = True Then vrati_tocku_cijevi = New Point3d(prva_tocka_cijevi.X, BasePt.Y, BasePt.Z)
            Return SamplerStatus.OK
        End If
    End Function
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        ' Draws to the constrained point, not the raw cursor.
        draw.Geometry.WorldLine(prva_tocka_cijevi, vrati_tocku_cijevi)
        Return True
    End Function
End Class
