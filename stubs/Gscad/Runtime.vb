' Stand-in for GstarCAD's Gssoft.Gscad.Runtime and Gssoft.Gscad.Colors (a CAD system, not rebuilt):
' only what the plug-in calls.
Namespace Gssoft.Gscad.Runtime

    ''' <summary>Marks a method as a command; the CAD registers it under GlobalName when it loads the assembly.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String

        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

End Namespace

Namespace Gssoft.Gscad.Colors

    Public Enum ColorMethod
        ByAci = 195
    End Enum

    Public NotInheritable Class Color
        Private ReadOnly method As ColorMethod
        Private ReadOnly index As Short

        Private Sub New(method As ColorMethod, index As Short)
            Me.method = method
            Me.index = index
        End Sub

        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            Return New Color(method, index)
        End Function
    End Class

End Namespace
