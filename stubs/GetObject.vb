' Stand-in for Visual Basic's GetObject(, ProgId), which attaches to a running program through COM's running-
' object table; there is none here. It lies in the global namespace, so that the launcher's calls reach it
' as they are written: it gives the stand-in CAD of that ProgId (stubs/CadStandIns) as the open one. Any other
' form goes on to Visual Basic's own GetObject.
Namespace Global

    Public Module GetObjectStandIn
        Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
            If String.IsNullOrEmpty(PathName) AndAlso [Class] IsNot Nothing Then Return CreateObject([Class])
            Return Interaction.GetObject(PathName, [Class])
        End Function
    End Module

End Namespace
