Imports System.IO

Public Class INIFiles
    Private _Path As String

    Sub New(ByVal Path As String)
        _Path = Path
    End Sub

    'Lee el valor de la clave en la seccion, o el valor por defecto
    Public Function GetString(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As String) As String
        ' When the file does not exist, DefaultValue comes back without any read, so a missing
        ' file and a missing key look the same to callers.
        If Not File.Exists(_Path) Then
            Return DefaultValue
        End If
        Dim inSection As Boolean = False
        For Each line As String In File.ReadAllLines(_Path)
            line = line.Trim()
            Dim equals As Integer = line.IndexOf("=")
            ' A bracketed line switches the current section. Names are trimmed and compared
            ' case-insensitively, so " [ main ] " matches "MAIN".
            If line.StartsWith("[") And line.EndsWith("]") Then
                inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), Section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection And Not line.StartsWith(";") And equals > 0 Then
                If String.Equals(line.Substring(0, equals).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                    Return line.Substring(equals + 1).Trim()
                End If
            End If
        Next
        Return DefaultValue
    End Function
End Class
