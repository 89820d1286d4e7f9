' Drags a block reference under the cursor so the user can pick its insertion point. Sampler
' stores each picked point, with Z forced to zero, in tocka_ubacaja and returns OK only when the
' point moved. Update then places the block at that point.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class Insert_Block2
    Inherits EntityJig
    ''' <summary>
    ''' Flattened point from the last accepted sample, which Update copies to the block.
    ''' </summary>
    Private lastmousePosition As Point3d = New Point3d()
    Public Property jiggedBlockReference As BlockReference
        Get
            Return Me.Entity
        End Get
        Set(value As BlockReference)

        End Set
    End Property

    Public Property currentPosition As Point3d
        Get
            Return jiggedBlockReference.Position
        End Get
        Set(value As Point3d)

        End Set
    End Property
    Public Sub New(ent As Entity)
        MyBase.New(ent)
    End Sub

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        'PROMPT FOR NEW INSERTION POINT 
        Dim jigPromptOptions As JigPromptPointOptions = New JigPromptPointOptions("Tocka ubacaja (ili pritisnite ESC) :")
        jigPromptOptions.UserInputControls = UserInputControls.NoNegativeResponseAccepted
        Dim jigPromptResult As PromptPointResult = prompts.AcquirePoint(jigPromptOptions)
        'CANCELLED?
        If jigPromptResult.Status <> PromptStatus.OK Then
            crt_ident = 0
            Return SamplerStatus.Cancel
        End If
        Dim newpoint As Point3d = New Point3d
        newpoint = jigPromptResult.Value

        tocka_ubacaja = New Point3d(newpoint.X, newpoint.Y, 0.0)
        'NO CHANGE IN DRAG?
        If newpoint.IsEqualTo(currentPosition, New Tolerance(0.01, 0.01)) Then
            Return SamplerStatus.NoChange
        Else
            lastmousePosition = tocka_ubacaja
            crt_ident = 1
            Return SamplerStatus.OK
        End If
    End Function

    Protected Overrides Function Update() As Boolean
        jiggedBlockReference.Position = lastmousePosition
        jiggedBlockReference.Rotation = 0.0
        Return True
    End Function

End Class
