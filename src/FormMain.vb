Public Class FormMain
    Public Form1 As FormInitial
    Public Form2 As FormAutomatic

    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsAutomatic() Then
            Form2 = New FormAutomatic()
            Form2.ShowDialog()
        Else
            Form1 = New FormInitial()
            Form1.ShowDialog()
        End If
        Application.Exit()
    End Sub

    Private Function IsAutomatic() As Boolean
        If (Environment.GetCommandLineArgs().Length = 2) Then
            If (Environment.GetCommandLineArgs()(1) = "auto") Then
                Return True
            End If
        End If
        Return False
    End Function
End Class
