Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.EditorInput
Imports Gssoft.Gscad.Geometry
''' <summary>
''' Drags a block reference after the cursor until an insertion point is picked: Sampler reads and
''' records each point, and Update moves the block there. The properties only read the jigged
''' entity, and their setters do nothing.
''' </summary>
Public Class insertBlock
    Inherits EntityJig
    Dim lastmousePosition As Point3d = New Point3d
    Sub New(ent As Entity)
        MyBase.New(ent)
    End Sub

    Public Property jiggedBlockReference As BlockReference
        Set(value As BlockReference)
        End Set
        Get
            Return Me.Entity
        End Get
    End Property

    Public Property currentPosition As Point3d
        Set(value As Point3d)
        End Set
        Get
            Return Me.jiggedBlockReference.Position
        End Get
    End Property

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim jigOpts As New JigPromptPointOptions("Točka ubačaja :")
        jigOpts.UserInputControls = UserInputControls.Accept3dCoordinates
        Dim dres = prompts.AcquirePoint(jigOpts)
        ' On cancel or any other non-OK result, identifikator is set to 0 and the jig stops.
        If dres.Status <> PromptStatus.OK Then
            identifikator = 0
            Return SamplerStatus.Cancel
        Else
            Dim acPoint3D As Point3d = dres.Value
            ins_TOCKA = acPoint3D
            ' A point within 0.01 of the block's current position returns NoChange, so small steps
            ' don't move the block.
            If acPoint3D.IsEqualTo(Me.currentPosition, New Gssoft.Gscad.Geometry.Tolerance(0.01, 0.01)) Then
                Return SamplerStatus.NoChange
            Else
                ' ins_TOCKA keeps the latest point even on NoChange, while lastmousePosition,
                ' which Update copies to the block, changes only here.
                lastmousePosition = acPoint3D
                identifikator = 1
                Return SamplerStatus.OK
            End If
        End If
    End Function

    Protected Overrides Function Update() As Boolean
        Me.jiggedBlockReference.Position = lastmousePosition
        Return True
    End Function
End Class
