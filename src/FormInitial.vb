''' <summary>
''' Manual upgrade entry point: loading ensures c:\sonda exists and reads the version data, and the
''' button trims the text box and requires a non-empty server URL. It then checks the typed version
''' with IsFormat, which allows one or three dot parts; empty text splits into one element, so it
''' also passes. Only non-empty text replaces the stored version before TaldenoFormUpgrade is shown
''' modally with that data. Exceptions are logged and shown in a message box, and closing the form
''' calls HandleSonda.InitializeSonda.
''' </summary>
Public Class FormInitial

    Private DataBmonitor As ClassDataBmonitor
    Private FormUpdate As DrameVio.TaldenoFormUpgrade
    Private server As String
    Private MainDirectory As String = "c:\sonda"

    Private Sub FormInitial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Upgrade Automatico - Version: 1.0.0"
        HandleFolder.CreateMainDirectory(MainDirectory)
        DataBmonitor = HandleDataVersion.getDataBmonitor()
    End Sub

    Private Sub validateTextbox()
        TextBox1.Text = TextBox1.Text.Trim()
    End Sub

    Private Sub ButtonDWL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDWL.Click
        Try
            validateTextbox()
            If DataBmonitor.URL <> "" Then
                If IsFormat() Then
                    If TextBox1.Text.Trim() <> "" Then
                        DataBmonitor.Version = TextBox1.Text
                    End If
                    FormUpdate = New TaldenoFormUpgrade(DataBmonitor)
                    FormUpdate.ShowDialog()
                Else
                    MessageBox.Show("Formato de version erroneo, Ejemplo: 1.2.3 o Vacio", "Error")
                End If
            Else
                MessageBox.Show("El Server es Vacio", "Error")
            End If
        Catch ex As Exception
            HandleLog.WriteLog("Error", "Error: " + ex.ToString())
            MessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    Private Function IsFormat() As Boolean
        Dim splitString As String() = TextBox1.Text().Split(".")
        If splitString.Length = 3 Or splitString.Length = 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub FormInitial_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        HandleSonda.InitializeSonda()
    End Sub
End Class
