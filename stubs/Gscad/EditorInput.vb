' Stand-in for GstarCAD's Gssoft.Gscad.EditorInput (a CAD system, not rebuilt): only what the plug-in calls.
' Prompts print to the console and points are typed there as x,y or x,y,z (an empty line is None; esc,
' anything else or the end of input is Cancel). Every typed point is also the cursor: PointMonitor is raised
' with the block references within 1 unit of it, and the tooltip text that the handlers gave is printed.
Imports System.Globalization
Imports Gssoft.Gscad.ApplicationServices
Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.Geometry

Namespace Gssoft.Gscad.EditorInput

    Public Enum PromptStatus
        Cancel = -5002
        None = 5000
        [Error] = -5001
        OK = 5100
    End Enum

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = 2
    End Enum

    <Flags>
    Public Enum UserInputControls
        GovernedByOrthoMode = 1
        NullResponseAccepted = 8
        Accept3dCoordinates = 128
    End Enum

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus

        Friend Sub New(status As PromptStatus)
            Me.Status = status
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult

        Public ReadOnly Property Value As Point3d

        Friend Sub New(status As PromptStatus, value As Point3d)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class SelectionSet
        Private ReadOnly ids As ObjectId()

        Friend Sub New(ids As ObjectId())
            Me.ids = ids
        End Sub

        Public Function GetObjectIds() As ObjectId()
            Return ids
        End Function
    End Class

    Public Class PromptSelectionResult
        Inherits PromptResult

        Public ReadOnly Property Value As SelectionSet

        Friend Sub New(status As PromptStatus, value As SelectionSet)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptPointOptions
        Public Property Message As String

        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class JigPromptPointOptions
        Public Property Message As String
        Public Property UserInputControls As UserInputControls

        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    ''' <summary>Keeps the entities whose XData has a group of each application named (code 1001).</summary>
    Public Class SelectionFilter
        Private ReadOnly values As TypedValue()

        Public Sub New(values As TypedValue())
            Me.values = values
        End Sub

        ''' <summary>
        ''' Only the 1001 values are checked here; other filter codes, such as entity type or layer,
        ''' are ignored, unlike GstarCAD, which applies each of them.
        ''' </summary>
        Friend Function Accepts(entity As Entity) As Boolean
            Return values.Where(Function(v) v.TypeCode = 1001).All(Function(v) entity.GetXDataForApplication(CStr(v.Value)) IsNot Nothing)
        End Function
    End Class

    Public Class JigPrompts
        Private ReadOnly editor As Editor

        Friend Sub New(editor As Editor)
            Me.editor = editor
        End Sub

        ''' <summary>
        ''' UserInputControls is ignored in this stub, so GovernedByOrthoMode does not constrain the
        ''' point as it does in GstarCAD when ortho is on.
        ''' </summary>
        Public Function AcquirePoint(options As JigPromptPointOptions) As PromptPointResult
            Return editor.ReadPoint(options.Message)
        End Function
    End Class

    Public MustInherit Class EntityJig
        Private ReadOnly jigged As Entity

        Protected Sub New(entity As Entity)
            jigged = entity
        End Sub

        Protected ReadOnly Property Entity As Entity
            Get
                Return jigged
            End Get
        End Property

        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
        Protected MustOverride Function Update() As Boolean

        Friend Function Sample(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function

        Friend Sub Apply()
            Update()
        End Sub
    End Class

    Public Class InputPointContext
        Private ReadOnly picked As FullSubentityPath()

        Friend Sub New(picked As FullSubentityPath())
            Me.picked = picked
        End Sub

        Public Function GetPickedEntities() As FullSubentityPath()
            Return picked
        End Function
    End Class

    Public Class PointMonitorEventArgs
        Inherits EventArgs

        Public ReadOnly Property Context As InputPointContext
        Friend ReadOnly ToolTipText As New Text.StringBuilder()

        Friend Sub New(context As InputPointContext)
            Me.Context = context
        End Sub

        Public Sub AppendToolTipText(value As String)
            ToolTipText.Append(value)
        End Sub
    End Class

    Public Delegate Sub PointMonitorEventHandler(sender As Object, e As PointMonitorEventArgs)

    Public Class Editor
        Public ReadOnly Property Document As Document

        Public Event PointMonitor As PointMonitorEventHandler

        Friend Sub New(document As Document)
            Me.Document = document
        End Sub

        Public Sub WriteMessage(message As String)
            Console.Write(message)
        End Sub

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Return ReadPoint(options.Message)
        End Function

        ''' <summary>Samples once with a typed point; Update follows when the sampler accepts it.</summary>
        Public Function Drag(jig As EntityJig) As PromptResult
            Dim status = jig.Sample(New JigPrompts(Me))
            If status = SamplerStatus.Cancel Then Return New PromptResult(PromptStatus.Cancel)
            If status = SamplerStatus.OK Then jig.Apply()
            Return New PromptResult(PromptStatus.OK)
        End Function

        ''' <summary>Every model-space entity that passes the filter, as a user answering ALL; none gives Error.</summary>
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Console.WriteLine("Select objects: ALL")
            Dim ids = ModelSpace().Where(Function(id) filter.Accepts(CType(id.GetObject(OpenMode.ForRead), Entity))).ToArray()
            If ids.Length = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids))
        End Function

        Friend Function ReadPoint(message As String) As PromptPointResult
            Console.Write(message)
            Dim line = Console.ReadLine()
            If Console.IsInputRedirected Then Console.WriteLine(line)
            If line IsNot Nothing AndAlso line.Trim() = "" Then Return New PromptPointResult(PromptStatus.None, Nothing)
            Dim parts = If(line, "").Split(","c)
            Dim values(2) As Double
            If parts.Length < 2 OrElse parts.Length > 3 Then Return New PromptPointResult(PromptStatus.Cancel, Nothing)
            For i = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i), NumberStyles.Float, CultureInfo.InvariantCulture, values(i)) Then
                    Return New PromptPointResult(PromptStatus.Cancel, Nothing)
                End If
            Next
            Dim point As New Point3d(values(0), values(1), values(2))
            MonitorPoint(point)
            Return New PromptPointResult(PromptStatus.OK, point)
        End Function

        Private Sub MonitorPoint(point As Point3d)
            Dim near = ModelSpace().Where(
                Function(id)
                    Dim reference = TryCast(id.GetObject(OpenMode.ForRead), BlockReference)
                    Return reference IsNot Nothing AndAlso reference.Position.IsEqualTo(point, New Tolerance(1, 1))
                End Function).Select(Function(id) New FullSubentityPath({id})).ToArray()
            Dim e As New PointMonitorEventArgs(New InputPointContext(near))
            RaiseEvent PointMonitor(Me, e)
            If e.ToolTipText.Length > 0 Then Console.WriteLine(e.ToolTipText.ToString())
        End Sub

        Private Function ModelSpace() As IEnumerable(Of ObjectId)
            ' The record's enumerator gives a copy of its ids, so handlers may add entities meanwhile.
            Return CType(Document.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord)
        End Function
    End Class

End Namespace
