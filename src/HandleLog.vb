''' <summary>
''' Appends one timestamped "fnc=msg" line to a per-day log file under c:\sonda\LogUpgrade\,
''' creating the folder first and ignoring every error.
''' </summary>
Module HandleLog

    Public Sub WriteLog(fnc As String, msg As String)
        Try

            CreateMainDirectory("c:\sonda\LogUpgrade\")
            ' Month and day are padded to two digits, giving names of the form
            ' UPDATE.yyyyMMdd.log.
            Dim pathTemp As String = "c:\sonda\LogUpgrade\UPDATE." & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0"c) & Now.Day.ToString.PadLeft(2, "0"c) + ".log"
            Dim sw As New System.IO.StreamWriter(pathTemp, True)
            sw.WriteLine(Now.ToString & ":" & fnc & "=" & msg)
            sw.Close()
        Catch ex As Exception
        End Try
    End Sub
End Module
