'Lo que comparten las pruebas: configuracion en la carpeta de trabajo, un paquete y un servidor local que lo sirve
Module TestHelpers
    Public Const Port As Integer = 18765
    Private Server As HttpListener

    Sub WriteSettings(version As String)
        File.WriteAllText("c:\sonda\" & Dns.GetHostName() & ".ini", "[MAIN]" & vbLf & "SERVER=127.0.0.1:" & Port & vbLf & "VERSION_QOE=" & version & vbLf)
        File.WriteAllText("c:\sonda\version.ini", "1.0.0" & vbLf)
        File.WriteAllText("c:\sonda\viejo.txt", "viejo")
        File.Delete("c:\sonda\leeme.txt")
        File.Delete(Path.GetTempPath() & version & ".zip")
    End Sub

    'Un zip con las entradas dadas; cada archivo tiene su nombre por contenido, deletefiles.txt nombra viejo.txt.
    'streamed lo escribe como a un flujo sin posicion (los tamaños van tras cada entrada): un CryptoStream con un hash pasa los bytes tal cual
    Function MakeZip(streamed As Boolean, ParamArray entries() As String) As Byte()
        Using buffer As New MemoryStream()
            Using zip As New ZipArchive(If(streamed, New CryptoStream(buffer, MD5.Create(), CryptoStreamMode.Write), CType(buffer, Stream)), ZipArchiveMode.Create)
                For Each name In entries
                    Dim entry = zip.CreateEntry(name)
                    If Not name.EndsWith("/") Then
                        Using writer As New StreamWriter(entry.Open())
                            writer.Write(If(name = "deletefiles.txt", "viejo.txt", name))
                        End Using
                    End If
                Next
            End Using
            Return buffer.ToArray()
        End Using
    End Function

    'Sirve install/1.2.3.zip en 127.0.0.1; cualquier otra ruta da 404
    Sub Serve()
        If Server IsNot Nothing Then Return
        Server = New HttpListener()
        Server.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        Server.Start()
        Dim package = MakeZip(False, "deletefiles.txt", "bin/", "bin/prog.txt", "leeme.txt")
        Dim worker As New Threading.Thread(
            Sub()
                While True
                    Dim context = Server.GetContext()
                    If context.Request.Url.AbsolutePath = "/install/1.2.3.zip" Then
                        context.Response.ContentLength64 = package.Length
                        context.Response.OutputStream.Write(package, 0, package.Length)
                    Else
                        context.Response.StatusCode = 404
                    End If
                    context.Response.Close()
                End While
            End Sub)
        worker.IsBackground = True
        worker.Start()
    End Sub

    Function LogText() As String
        Return File.ReadAllText("c:\sonda\LogUpgrade\UPDATE." & Now.ToString("yyyyMMdd") & ".log")
    End Function

    'Mientras corre la accion, pasa cada formulario abierto a onTick (por ejemplo para cerrar un mensaje);
    'pasados 30 segundos los cierra, para que una prueba que falla no se quede esperando
    Sub WhileOpen(action As Action, onTick As Action(Of Form))
        Dim timer As New Timer With {.Interval = 300}
        Dim limit = Now.AddSeconds(30)
        AddHandler timer.Tick, Sub()
                                   For Each form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If Now > limit Then form.Close() Else onTick(form)
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Stop()
    End Sub
End Module
