Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.GZip
Imports System
Imports System.IO
Imports System.IO.Compression

Module ClassCompression
    ''' <summary>
    ''' Extracts every file in pathData whose name equals nameZip into pathOut. pathData is joined
    ''' to the file name by plain concatenation, so it needs a trailing separator. DesComprimir's
    ''' result is not used, so this returns True either way.
    ''' </summary>
    Public Function DesComprimirArchivos(pathData As String, pathOut As String, nameZip As String) As Boolean
        Dim d As New DirectoryInfo(pathData)
        Dim Files As FileInfo() = d.GetFiles() 'Getting all Files
        Dim currentFile As FileInfo
        Dim Cont As Integer
        For Cont = 0 To Files.Length - 1
            currentFile = Files(Cont)
            If currentFile.Name = nameZip Then
                DesComprimir(pathData + currentFile.Name, pathOut)
            End If
        Next

        Return True
    End Function

    Sub Comprimir(fileToCompress As FileInfo)

        Using originalFileStream As FileStream = fileToCompress.OpenRead()

            ' Only non-hidden files whose extension is not ".zip" are compressed, so earlier
            ' outputs are not compressed again.
            If ((File.GetAttributes(fileToCompress.FullName) And FileAttributes.Hidden) <> FileAttributes.Hidden) And (Not fileToCompress.Extension = ".zip") Then

                Using compressedFileStream As FileStream = File.Create(fileToCompress.FullName + ".zip")
                    ' Writes the single file as a GZip stream under its own name plus ".zip", so
                    ' "a.log" becomes "a.log.zip".
                    Using compressionStream As New GZipStream(compressedFileStream, CompressionMode.Compress)
                        originalFileStream.CopyTo(compressionStream)

                        Console.WriteLine("Compressed {0} from {1} to {2} bytes.", fileToCompress.Name, fileToCompress.Length.ToString(), compressedFileStream.Length.ToString())
                    End Using
                End Using
            End If
        End Using
    End Sub

    Public Function DesComprimir(pathIN As String, pathOUT As String) As Boolean
        ' Each file entry is extracted in its own Try, so a failing entry is logged and the loop
        ' moves on. An error in reading the archive itself returns False.
        Dim AZipInputStream As ZipInputStream = New ZipInputStream(File.OpenRead(pathIN))
        Dim aZipEntry As ZipEntry
        Dim buffer() As Byte
        Dim lenZipEntry As Long

        Try
            aZipEntry = AZipInputStream.GetNextEntry()
            While Not aZipEntry Is Nothing
                If (Not aZipEntry.IsDirectory) Then
                    Try
                        ' Entry names that resolve outside pathOUT, such as "..\x.txt", are
                        ' rejected before any folder or file is created.
                        If Not EntradaDentroDe(pathOUT, aZipEntry.Name) Then
                            Throw New IOException("Ruta de entrada fuera del directorio destino: " + aZipEntry.Name)
                        End If
                        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(pathOUT + aZipEntry.Name)))
                        Using outStream As IO.FileStream = File.Create(pathOUT + aZipEntry.Name)
                            lenZipEntry = aZipEntry.Size()
                            ' The buffer length is the declared entry size, or 4096 when the size
                            ' is unknown (negative). Size 10 gives 10 bytes and Size -1 gives
                            ' 4096. Size 0 gives an empty buffer whose first Read returns 0,
                            ' leaving an empty file.
                            ReDim buffer(0 To If(lenZipEntry < 0, 4096, lenZipEntry) - 1)
                            While True
                                lenZipEntry = AZipInputStream.Read(buffer, 0, buffer.Length)
                                If lenZipEntry > 0 Then
                                    outStream.Write(buffer, 0, CInt(lenZipEntry))
                                Else
                                    Exit While
                                End If
                            End While
                            outStream.Close()
                        End Using
                        HandleLog.WriteLog("Descomprimido", "Nombre Archivo: " + pathOUT + aZipEntry.Name)
                    Catch e As Exception
                        HandleLog.WriteLog("Error", "Error al descomprimir: " + e.ToString())
                    End Try
                ElseIf Not EntradaDentroDe(pathOUT, aZipEntry.Name) Then
                    HandleLog.WriteLog("Error", "Ruta de entrada fuera del directorio destino: " + aZipEntry.Name)
                Else
                    If (Not Directory.Exists(pathOUT + aZipEntry.Name)) Then

                        Directory.CreateDirectory(pathOUT + aZipEntry.Name)
                    End If
                End If
                aZipEntry = AZipInputStream.GetNextEntry()
            End While
        Catch ex As Exception
            HandleLog.WriteLog("Error", "Error Zip " + ex.ToString())
            Return False
        Finally
            AZipInputStream.Close()
        End Try

        Return True
    End Function

    Friend Function EntradaDentroDe(pathOUT As String, entryName As String) As Boolean
        ' Both paths are normalized to the platform separator so that backslash entry names
        ' compare correctly.
        pathOUT = pathOUT.Replace("\"c, Path.DirectorySeparatorChar)
        entryName = entryName.Replace("\"c, Path.DirectorySeparatorChar)
        Dim basePath As String = Path.GetFullPath(If(String.IsNullOrEmpty(pathOUT), ".", pathOUT))
        ' The trailing separator stops a sibling such as "C:\out2\" from passing as inside
        ' "C:\out".
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            basePath += Path.DirectorySeparatorChar
        End If
        ' With pathOUT "C:\out\", the entry "sub\..\..\x.txt" resolves to "C:\x.txt". That lacks
        ' the "C:\out\" prefix, so the result is False. The comparison ignores case, and an empty
        ' pathOUT uses the current directory as the base.
        Dim target As String = Path.GetFullPath(pathOUT + entryName)
        Return target.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function

End Module
