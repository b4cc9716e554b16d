' Stand-in for GstarCAD's Gssoft.Gscad.ApplicationServices (a CAD system, not rebuilt): only what the plug-in
' calls. One active document, made on first use with a new drawing; system variables in a dictionary.
Imports Gssoft.Gscad.DatabaseServices
Imports Gssoft.Gscad.EditorInput

Namespace Gssoft.Gscad.ApplicationServices

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor

        Friend Sub New(database As Database)
            Me.Database = database
            Editor = New Editor(Me)
        End Sub

        Public ReadOnly Property TransactionManager As DatabaseServices.TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property

        ''' <summary>Nothing else edits the drawing here, so the lock has nothing to hold off.</summary>
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function
    End Class

    Public NotInheritable Class DocumentLock
        Implements IDisposable

        Friend Sub New()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class DocumentCollection
        Private active As Document

        Friend Sub New()
        End Sub

        Public ReadOnly Property MdiActiveDocument As Document
            Get
                If active Is Nothing Then active = New Document(New Database(True, False))
                Return active
            End Get
        End Property
    End Class

    ''' <summary>The CAD's main window; there is none here, so its handle is zero.</summary>
    Public Class Window
        Friend Sub New()
        End Sub

        Public ReadOnly Property Handle As IntPtr = IntPtr.Zero
    End Class

End Namespace

Namespace Gssoft.Gscad.ApplicationServices.Core

    Public NotInheritable Class Application
        Private Shared ReadOnly variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"INSUNITS", CShort(4)}}

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection()
        Public Shared ReadOnly Property MainWindow As New Window()

        Public Shared Function GetSystemVariable(name As String) As Object
            Return variables(name)
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            variables(name) = value
        End Sub
    End Class

End Namespace
