''' <summary>
''' Chooses the mode at startup: GetCommandLineArgs puts the executable path at index 0, so a length
''' of 2 means exactly one argument. If that argument is "auto", FormAutomatic is shown modally;
''' otherwise FormInitial is. When the dialog closes, the application exits.
''' </summary>
Public Class FormMain
    Public InitialForm As FormInitial
    Public AutomaticForm As FormAutomatic

    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsAutomatic() Then
            AutomaticForm = New FormAutomatic()
            AutomaticForm.ShowDialog()
        Else
            InitialForm = New FormInitial()
            InitialForm.ShowDialog()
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
