Imports Gssoft.Gscad
Imports Gssoft.Gscad.Runtime
Imports Gssoft.Gscad.ApplicationServices
Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.EditorInput
Imports Gssoft.Gscad.Geometry
Imports GsCore

''' <summary>
''' Rotates a block reference about its insertion point so that it faces the cursor while the user
''' moves it, as an EntityJig driven by the editor. Sampler takes each cursor point and stores it in
''' lastmousePosition, and Update then turns the block toward that point. The jig writes
''' identifikator1 as 1 after an accepted point and 0 on exit, and writes ins_TOCKA1 with the last
''' cursor point flattened to Z 0.
''' </summary>
Public Class rotateBlockJig
    Inherits EntityJig

#Region "Properties"
    ''' <summary>
    ''' Written only by Sampler and read by Update, so it holds the latest accepted cursor point.
    ''' </summary>
    Dim lastmousePosition As New Point3d
#End Region

#Region "Constructors"
    Public Sub New(ByVal ent As Entity)
        MyBase.New(ent)
    End Sub
#End Region

#Region "EntityJig Methods"
    Public Property jiggedBlockReference As BlockReference
        Get
            Return Entity
        End Get
        Set(ByVal value As BlockReference)
            'do nothing
        End Set
    End Property


    Public Property currentPosition As Point3d
        Get
            Return jiggedBlockReference.Position
        End Get
        Set(ByVal value As Point3d)
            'do nothing
        End Set
    End Property

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim jigOptions As New JigPromptPointOptions("Rotacija :")
        jigOptions.UserInputControls = ( _
        UserInputControls.GovernedByOrthoMode _
         Or UserInputControls.Accept3dCoordinates _
         Or UserInputControls.NullResponseAccepted)
        Dim acPntRes As PromptPointResult = prompts.AcquirePoint(jigOptions)
        ' Any status other than OK, such as Esc or Enter with no point, ends the jig and sets
        ' identifikator1 to 0.
        If acPntRes.Status <> PromptStatus.OK Then
            identifikator1 = 0
            Return SamplerStatus.Cancel
        End If
        Dim newmousePosition As Point3d = acPntRes.Value
        ' A cursor within 0.05 of the insertion point is ignored, so Update never takes an angle
        ' from a near-zero vector.
        If newmousePosition.IsEqualTo(Me.currentPosition, New Tolerance(0.05, 0.05)) Then
            Return SamplerStatus.NoChange
        Else
            lastmousePosition = newmousePosition
            identifikator1 = 1
            Return SamplerStatus.OK
        End If
    End Function

    Protected Overrides Function Update() As Boolean
        Dim currentPosition2d As New Point2d(Me.currentPosition.X, Me.currentPosition.Y)
        Dim newmousePosition2d As New Point2d(lastmousePosition.X, lastmousePosition.Y)
        ins_TOCKA1 = New Point3d(newmousePosition2d.X, newmousePosition2d.Y, 0)


        ' The angle is in radians, counterclockwise from the X axis. For example, a cursor 1 unit
        ' right of and 1 unit above the insertion point gives π/4. Z values are dropped.
        Me.jiggedBlockReference.Rotation = currentPosition2d.GetVectorTo(newmousePosition2d).Angle
        Return True
    End Function
#End Region
End Class
