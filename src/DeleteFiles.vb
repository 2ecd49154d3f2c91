Imports System.IO
Module DeleteFiles
    ''' <summary>
    ''' Module-level array filled and returned by getNameList; its contents persist between calls.
    ''' </summary>
    Private ClassListFiles() As ClassFiles

    Dim NameFileName As String = "deletefiles.txt"
    ' Verifica la existencia del archivo
    Function ExistFile(pathFiles As String) As Boolean
        If IO.File.Exists(pathFiles + "\" + NameFileName) Then
            Return True
        Else
            Return False
        End If
    End Function

    'Obtiene la lista de archivos a borrar
    Function getNameList(ByVal pathFiles As String) As ClassFiles()
        Dim fileItem As ClassFiles
        Dim x As Integer = 1
        Dim line As String = ""
        Dim sr As StreamReader
        Try
            sr = New StreamReader(pathFiles + NameFileName)
            Do While sr.Peek() >= 0
                line = sr.ReadLine()
                ' Blank lines and the literal text "Nothing" are skipped, and each kept line
                ' becomes an entry with Action "-".
                If line <> "" And line <> "Nothing" Then
                    fileItem = New ClassFiles()
                    fileItem.Name = line
                    fileItem.Action = "-"
                    ' Grows the array to x+1 slots but fills only index x-1, so n kept lines give
                    ' n items plus a trailing Nothing; 2 lines give 3 slots.
                    ReDim Preserve ClassListFiles(0 To x)
                    ClassListFiles(x - 1) = fileItem
                    x = x + 1
                End If
            Loop
            sr.Close()
        Catch
            ' A read failure returns Nothing, which DeleteListFiles treats as nothing to delete.
            Return Nothing
        End Try

        Return ClassListFiles
    End Function

    'Rutina para borrado de archivos
    Sub DeleteListFiles(ClassLF As ClassFiles(), pathFile As String)
        If IsNothing(ClassLF) Then Exit Sub
        ' Each name must stay inside pathFile and is removed as a directory with its contents if
        ' one exists, else as a file. Null slots are skipped, and a failing item is logged while
        ' the loop continues.
        For Each cls In ClassLF
            Try
                If Not IsNothing(cls) Then
                    HandleLog.WriteLog("Name", "Nombre: " + pathFile + cls.Name)
                    If Not ClassCompression.EntradaDentroDe(pathFile, cls.Name) Then
                        HandleLog.WriteLog("Error", "Ruta fuera del directorio destino: " + cls.Name)
                    ElseIf (Directory.Exists(pathFile + cls.Name)) Then
                        Directory.Delete(pathFile + cls.Name, True)
                    ElseIf (File.Exists(pathFile + cls.Name)) Then
                        File.Delete(pathFile + cls.Name)
                    Else
                        HandleLog.WriteLog("Error", "No exite archivo: " + cls.Name)
                    End If
                End If
            Catch ex As Exception
                HandleLog.WriteLog("Error", "Error Borrado " + ex.ToString())
            End Try
        Next
    End Sub

End Module
