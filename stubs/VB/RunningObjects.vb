' Stand-in for GetObject without a path, which fails under Mono since there is no COM:
' it returns the stand-in application already running in this process for that class,
' else starts one as CreateObject does. BrideZo binds to it by name, since it comes before
' the imported Microsoft.VisualBasic.Interaction.
Namespace norrarix.Tools

    Public Module RunningObjects

        Private ReadOnly Running As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub Register(progId As String, app As Object)
            SyncLock Running
                Running(progId) = app
            End SyncLock
        End Sub

        Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
            Try
                Return Interaction.GetObject(PathName, [Class])
            Catch ex As Exception
            End Try
            Dim app As Object = Nothing
            SyncLock Running
                If [Class] IsNot Nothing AndAlso Running.TryGetValue([Class], app) Then Return app
            End SyncLock
            Return CreateObject([Class])
        End Function

    End Module

End Namespace
