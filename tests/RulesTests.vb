'Las reglas en las que descansan los trabajos: configuracion, version, paquete y borrado
Public Class RulesTests
    <Fact>
    Sub FormatPathMakesAnHttpFolder()
        Assert.Equal("http://updates.example/", FormatPath("updates.example"))
        Assert.Equal("http://host/install/", FormatPath("http://host\install"))
        Assert.Equal("https://host/", FormatPath("https://host"))
        Assert.Equal("", FormatPath(""))
    End Sub

    <Fact>
    Sub CurrentVersionIsTheFirstLineOfVersionIniElseTheGivenOne()
        WriteSettings("1.2.3")
        ' The first line of version.ini (1.0.0) wins over the passed value. Only when the file is
        ' gone is the passed 1.2.3 returned.
        Assert.Equal("1.0.0", getCurrentVersion("1.2.3"))
        File.Delete("c:\sonda\version.ini")
        Assert.Equal("1.2.3", getCurrentVersion("1.2.3"))
    End Sub

    <Fact>
    Sub IniGetStringReadsTheKeyOfItsSectionElseTheDefault()
        ' The same key also appears in another section, in comments and with padding and lower
        ' case. Getting "uno" shows section scoping, comment skipping, trimming and
        ' case-insensitive matching together.
        File.WriteAllText("prueba.ini", "[OTRA]" & vbLf & "SERVER=otro" & vbLf & "; SERVER=comentario" & vbLf & " [ main ] " & vbLf & "; SERVER=comentario" & vbLf & " server = uno " & vbLf)
        Dim ini As New INIFiles("prueba.ini")
        Assert.Equal("uno", ini.GetString("MAIN", "SERVER", "x"))
        Assert.Equal("x", ini.GetString("MAIN", "URL_UPGRADE", "x"))
        ' A missing file yields the default, just like a missing key.
        Assert.Equal("x", New INIFiles("falta.ini").GetString("MAIN", "SERVER", "x"))
    End Sub

    <Fact>
    Sub UrlUpgradeReplacesTheServersInstallFolder()
        WriteSettings("1.2.3")
        File.AppendAllText("c:\sonda\" & Dns.GetHostName() & ".ini", "URL_UPGRADE=otro\paquetes" & vbLf)
        Assert.Equal("http://otro/paquetes/", getDataBmonitor().URL)
    End Sub

    <Fact>
    Sub UnzipFillsADestinationEndingInBackslashAndRefusesEntriesLeavingIt()
        Dim folder = Path.Combine(Directory.GetCurrentDirectory(), "zip") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(folder)
        'Escrito como flujo (tamaños desconocidos al leer) y sin entrada para la carpeta bin/
        File.WriteAllBytes(folder & "paquete.zip", MakeZip(True, "bin/prog.txt", "../fuera.txt"))
        ' bin/prog.txt must be created although the zip has no bin/ entry, while ../fuera.txt is
        ' only logged as leaving the destination.
        ClassCompression.DesComprimirArchivos(folder, "destino\", "paquete.zip")
        Assert.Equal("bin/prog.txt", File.ReadAllText("destino\bin/prog.txt"))
        Assert.Contains("fuera del directorio destino: ../fuera.txt", LogText())
        ' The escaping entry must appear neither beside the test nor under destino.
        Assert.False(File.Exists("fuera.txt") Or File.Exists("destino\../fuera.txt"))
    End Sub

    <Fact>
    Sub DeleteListFilesRemovesTheListedFileAndFolderAndLogsAMissingName()
        'La carpeta se escribe con / para que aqui ../ salga de ella, como ..\ en Windows
        File.WriteAllText("lista\deletefiles.txt", "archivo.txt" & vbLf & "carpeta" & vbLf & "falta.txt" & vbLf & "../conservar.txt" & vbLf)
        File.WriteAllText("conservar.txt", "x")
        Directory.CreateDirectory("borrar/carpeta")
        File.WriteAllText("borrar/archivo.txt", "x")
        ' getNameList reads deletefiles.txt from the given folder, and each listed name is taken
        ' relative to "borrar/".
        DeleteFiles.DeleteListFiles(DeleteFiles.getNameList("lista\"), "borrar/")
        Assert.False(File.Exists("borrar/archivo.txt"))
        Assert.False(Directory.Exists("borrar/carpeta"))
        ' A listed name that does not exist is logged, with the message spelled as it stands, and
        ' deleting goes on.
        Assert.Contains("No exite archivo: falta.txt", LogText())
        ' "../conservar.txt" would leave borrar/, and that file must survive.
        Assert.True(File.Exists("conservar.txt"))
        'Sin lista que leer no hay nada que borrar
        DeleteFiles.DeleteListFiles(DeleteFiles.getNameList("falta\"), "borrar/")
    End Sub
End Class
