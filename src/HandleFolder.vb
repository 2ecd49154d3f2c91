''' <summary>
''' Creates a directory only when it does not already exist.
''' </summary>
Module HandleFolder

    Public Sub CreateMainDirectory(PathDirectory As String)
        If Not System.IO.Directory.Exists(PathDirectory) Then
            System.IO.Directory.CreateDirectory(PathDirectory)
        End If
    End Sub

End Module
