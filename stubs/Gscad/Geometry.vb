' Stand-in for GstarCAD's Gssoft.Gscad.Geometry (a CAD system, not rebuilt): only what the plug-in calls.
Imports System.Globalization

Namespace Gssoft.Gscad.Geometry

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Function IsEqualTo(other As Point3d, tolerance As Tolerance) As Boolean
            Return Math.Sqrt((X - other.X) ^ 2 + (Y - other.Y) ^ 2 + (Z - other.Z) ^ 2) <= tolerance.EqualPoint
        End Function

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0:0.####},{1:0.####},{2:0.####})", X, Y, Z)
        End Function
    End Structure

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public Function GetVectorTo(point As Point2d) As Vector2d
            Return New Vector2d(point.X - X, point.Y - Y)
        End Function
    End Structure

    Public Structure Vector2d
        Private ReadOnly x As Double
        Private ReadOnly y As Double

        Friend Sub New(x As Double, y As Double)
            Me.x = x
            Me.y = y
        End Sub

        ''' <summary>Angle from the X axis, counterclockwise, in [0, 2pi).</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim a As Double = Math.Atan2(y, x)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property
    End Structure

    ''' <summary>An affine transformation; rows of a 4x4 matrix.</summary>
    Public Structure Matrix3d
        Private ReadOnly m As Double(,)

        Private Sub New(elements As Double(,))
            m = elements
        End Sub

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d(New Double(,) {{1, 0, 0, 0}, {0, 1, 0, 0}, {0, 0, 1, 0}, {0, 0, 0, 1}})
            End Get
        End Property

        Friend Function Apply(p As Point3d) As Point3d
            Return New Point3d(m(0, 0) * p.X + m(0, 1) * p.Y + m(0, 2) * p.Z + m(0, 3),
                               m(1, 0) * p.X + m(1, 1) * p.Y + m(1, 2) * p.Z + m(1, 3),
                               m(2, 0) * p.X + m(2, 1) * p.Y + m(2, 2) * p.Z + m(2, 3))
        End Function
    End Structure

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0:0.####},{1:0.####},{2:0.####})", X, Y, Z)
        End Function
    End Structure

    ''' <summary>Only the distance within which two points are equal is used here.</summary>
    Public Structure Tolerance
        Friend ReadOnly EqualPoint As Double

        ''' <summary>
        ''' The equalVector argument is ignored in this stub and only the point tolerance is kept,
        ''' unlike GstarCAD's Tolerance, which also keeps it as EqualVector.
        ''' </summary>
        Public Sub New(equalVector As Double, equalPoint As Double)
            Me.EqualPoint = equalPoint
        End Sub
    End Structure

End Namespace
