''' <summary>
''' Builds the update settings object. getDataBmonitor reads the server and upgrade URL from the INI
''' settings and passes both through FormatPath. It then takes the target version from the INI and
''' the installed version from getCurrentVersion, and logs both.
''' </summary>
Module HandleDataVersion
    Dim DataBmonitor As ClassDataBmonitor
    Dim server As String

    Dim pathVersion As String = "c:\sonda\version.ini"

    Public Function getDataBmonitor() As ClassDataBmonitor
        DataBmonitor = New ClassDataBmonitor

        server = TALDENOVars.INI.GetString("MAIN", "SERVER", "updates.example")
        server = FormatPath(server)



        DataBmonitor.URL = TALDENOVars.INI.GetString("MAIN", "URL_UPGRADE", server + "install/")


        ' An empty URL_UPGRADE falls back to server plus "install/". A non-empty value is
        ' normalised, which leaves an already formatted value unchanged.
        If DataBmonitor.URL = "" Then
            DataBmonitor.URL = server + "install/"
        Else
            DataBmonitor.URL = FormatPath(DataBmonitor.URL)
        End If


        'VARIABLE FROM TALDENO_MAIN
        DataBmonitor.Version = TALDENOVars.INI.GetString("MAIN", "VERSION_QOE", "")
        DataBmonitor.CurrentVersion = getCurrentVersion(DataBmonitor.Version)
        HandleLog.WriteLog("MAIN", "Bmonitor_Version: " & DataBmonitor.Version & " - CurrentVersion: " & DataBmonitor.CurrentVersion)

        Return DataBmonitor
    End Function

    Public Function FormatPath(PathServer As String) As String
        PathServer = PathServer.Replace("\", "/")

        Try
            HandleLog.WriteLog("UPGRADE", "PathServer: " & PathServer)

            ' For an empty string this index is -1 and throws, so the catch returns "".
            If PathServer(PathServer.Length - 1) <> "/" Then
                PathServer = PathServer + "/"
            End If

            If PathServer.IndexOf("http://") = -1 And PathServer.IndexOf("https://") = -1 Then
                PathServer = "http://" + PathServer
            End If
        Catch ex As Exception
            HandleLog.WriteLog("UPGRADE", "Error ex: " & ex.ToString)
            Return ""
        End Try

        Return PathServer
    End Function

    Public Function getCurrentVersion(VersionBmonitor As String) As String
        Dim CurrentVersion As String = VersionBmonitor

        Try
            Using objReader As New System.IO.StreamReader(pathVersion)
                ' Only the first line is used. A missing or empty file throws and the INI version
                ' is returned, so both versions then match.
                CurrentVersion = objReader.ReadLine().Trim
                objReader.Close()
                Return CurrentVersion
            End Using
        Catch ex As Exception
        End Try

        Return VersionBmonitor
    End Function

End Module
