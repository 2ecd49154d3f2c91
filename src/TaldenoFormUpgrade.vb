Imports System.ComponentModel
Imports System.IO
Imports System.Net

Public Class TaldenoFormUpgrade
    Public Sub New(ByVal DataBmonitor As ClassDataBmonitor)

        _DataBmonitor = DataBmonitor

        pathFileWeb = _DataBmonitor.URL + _DataBmonitor.Version + ".zip"
        pathFileLocal = Path.GetTempPath() + _DataBmonitor.Version + ".zip"

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The worker thread cannot touch controls, so it passes these delegates to Me.Invoke to run on
    ''' the UI thread.
    ''' </summary>
    Public Delegate Sub ChangeTextsSafe(length As Long, position As Integer, percent As Integer, speed As Double)
    Public Delegate Sub DownloadCompleteSafe(cancelled As Boolean)

    ''' <summary>
    ''' On success, the zip is extracted before Close. Close raises FormClosing, which restarts the
    ''' service. On failure or cancel, Retry is enabled again.
    ''' </summary>
    Public Sub DownloadComplete(cancelled As Boolean)
        If cancelled Then
            Me.btnRetry.Enabled = True
        Else
            DeleteFileSonda()
            GetFilesZip()
            Me.Close()
            MessageBox.Show("Descarga completada!", "¡Completado!",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ProgressBar1.Value = 0
        Label1.Text = "Descargando de: "
        Label3.Text = "Tamaño archivo: "
        Label4.Text = "Descargando: "
        Label5.Text = "Velocidad de descarga: "
    End Sub

    Public Sub ChangeTexts(length As Long, position As Integer, percent As Integer, speed As Double)
        Label1.Text = "Descargando de: " + Me.pathFileWeb
        Label3.Text = "Tamaño archivo: " & Math.Round(length / 1024, 2) & " KB"
        Label4.Text = "Descargando: " & Math.Round(position / 1024, 2) & " KB of " &
                      Math.Round(length / 1024, 2) & "KB (" & Me.ProgressBar1.Value & "%)"
        ' -1 means no average has been computed yet.
        If speed = -1 Then
            Label5.Text = "Velocidad de descarga: calculating..."
        Else
            Label5.Text = "Velocidad de descarga: " & Math.Round(speed / 1024, 2) & " KB/s"
        End If

        ProgressBar1.Value = percent
    End Sub

    Private Const MaxArraySpeedLength As Integer = 1000
    ''' <summary>
    ''' Ring of speed samples, one sample for every five reads, averaged by GetAVGSpeed.
    ''' </summary>
    Private AVGSpeed(MaxArraySpeedLength) As Integer
    Private _DataBmonitor As ClassDataBmonitor
    Private pathFileWeb As String
    Private pathFileLocal As String

    ''' <summary>
    ''' Runs on the worker thread. It downloads pathFileWeb into pathFileLocal in 4096-byte reads
    ''' and reports progress after each read.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse

        Try
            request = HttpWebRequest.Create(pathFileWeb)
            response = request.GetResponse()
        Catch ex As Exception
            ' A failed request calls DownloadComplete(True), which leaves the Retry button
            ' enabled.
            MessageBox.Show("Ha occurrido un error mientras descargaba. Posibles Causas:" & ControlChars.NewLine &
                            "1) No Existe el Archivo" & ControlChars.NewLine &
                            "2) Error en el Servidor remoto",
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Dim d As New DownloadCompleteSafe(AddressOf DownloadComplete)
            Me.Invoke(d, New Object() {True})
            Exit Sub
        End Try


        Dim length As Long = response.ContentLength

        Dim d1 As New ChangeTextsSafe(AddressOf ChangeTexts)
        Me.Invoke(d1, New Object() {length, 0, 0, 0})

        ' FileMode.Create truncates any file left from an earlier attempt.
        Dim fs As New FileStream(pathFileLocal, System.IO.FileMode.Create)

        Dim sw As New Stopwatch
        Dim speed As Double = -1
        Dim flush_count As Integer = 0
        Dim percent As Short = 0
        Dim Pivot As Integer = 0
        Dim position As Integer
        InitializeAVGSpeed()
        Dim bytes() As Byte
        While Not BackgroundWorker1.CancellationPending
            sw.Start()

            bytes = New Byte(4095) {}
            Dim read As Integer = response.GetResponseStream().Read(bytes, 0, bytes.Length)
            position += read

            ' ContentLength is -1 when unknown, and percent then stays 0. Example: 2048 of 4096
            ' bytes gives 50.
            If length > 0 Then percent = Math.Round(position / length * 100)

            ' Progress is reported before the zero-read check, so the final position is still
            ' shown.
            Me.Invoke(d1, New Object() {length, position, percent, speed})

            If read = 0 Then Exit While

            fs.Write(bytes, 0, read)

            sw.Stop()

            flush_count += 1
            If flush_count >= 5 Then
                ' 20480 is five full 4096-byte reads, divided by the seconds the stopwatch has
                ' accumulated over those reads. Example: 500 ms gives 40960 B/s.
                speed = GetAVGSpeed(Pivot, 20480 / (sw.ElapsedMilliseconds / 1000))
                If Pivot >= MaxArraySpeedLength Then
                    Pivot = 0
                Else
                    Pivot += 1
                End If
                sw.Reset()
                flush_count = 0
            End If

            Application.DoEvents()
        End While

        response.GetResponseStream().Close()
        fs.Close()

        ' On cancel, the partial file is deleted, the labels are reset and the application exits.
        If BackgroundWorker1.CancellationPending Then
            File.Delete(pathFileLocal)  'Eliminar el Archivo
            Dim d2 As New DownloadCompleteSafe(AddressOf DownloadComplete)
            Me.Invoke(d2, New Object() {True})
            Application.Exit()
        Else
            Dim d2 As New DownloadCompleteSafe(AddressOf DownloadComplete)
            Me.Invoke(d2, New Object() {False})
        End If
    End Sub

    Public Sub InitializeAVGSpeed()
        For i As Integer = 0 To MaxArraySpeedLength - 1
            AVGSpeed(i) = 0
        Next
    End Sub

    ''' <summary>
    ''' Stores Value at slot Pivote unless it is infinite, which happens when zero milliseconds
    ''' elapsed. It then returns the mean of all 1000 slots, including slots still zero. Example:
    ''' one sample of 40960 gives 40.96, which rounds to 41.
    ''' </summary>
    Public Function GetAVGSpeed(Pivote As Integer, Value As Double) As Integer
        Dim aux As Long = 0
        If Double.IsInfinity(Value) = False Then AVGSpeed(Pivote) = CInt(Value)
        For i As Integer = 0 To MaxArraySpeedLength - 1
            aux += AVGSpeed(i)
        Next
        GetAVGSpeed = aux / MaxArraySpeedLength
    End Function


    ''' <summary>
    ''' Sets the cancellation flag checked by the download loop. Closing the form restarts the
    ''' service if it was stopped.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        BackgroundWorker1.Dispose()
        Try
            HandleLog.WriteLog("UPGRADE", "Cancelado por le usuario")
            BackgroundWorker1.WorkerSupportsCancellation = True
            BackgroundWorker1.CancelAsync()
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TaldenoFormUpgrade_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Upgrade Manual - Version: 1.0.0"
        ' The upgrade proceeds only when a target version exists and differs from the installed
        ' one. Otherwise the form closes without stopping anything.
        If _DataBmonitor.Version <> "" And _DataBmonitor.Version <> _DataBmonitor.CurrentVersion Then
            HandleLog.WriteLog("UPGRADE", "Inicio Actualizacion Manual")
            ProcessUpgrade()
        Else
            HandleLog.WriteLog("UPGRADE", "Es vacio la version o Es la misma version que se va a descargar")
            MessageBox.Show("Es vacio la version o Es la misma version que se va a descargar", "Error")
            Me.Close()
        End If
    End Sub

    Dim pathDestiny As String = "c:\sonda\"

    Private Sub ProcessUpgrade()
        ' ******* Cerrar Sonda  ***** '
        HandleSonda.CloseSonda()
        ' This is set only after the processes have been stopped, so FormClosing restarts the
        ' service only in that case.
        offSonda = True
        StartDownload()
        ' ******* Cerrar Sonda [FIN] ***** '
    End Sub

    ''' <summary>
    ''' Dots are removed and the digits compared as integers. Example: "1.2.3" against "1.3.0"
    ''' compares 123 with 130 and returns -1. Non-numeric text makes Convert.ToInt32 throw.
    ''' </summary>
    Private Function CompareVersion() As Integer
        'Return -1 --> Si la version a evaluar es mas grande que la actual
        'Return 0 --> Si son iguales

        Dim currentVer As String = _DataBmonitor.CurrentVersion.Replace(".", "")
        Dim downloadVer = _DataBmonitor.Version.Replace(".", "")

        If Convert.ToInt32(currentVer) < Convert.ToInt32(downloadVer) Then
            Return -1
        Else
            Return 0
        End If

    End Function

    Private Sub DeleteFileSonda()
        ' Extracts the zip into a temp subfolder named after the version. It then passes the list
        ' of extracted files and c:\sonda\ to DeleteFiles.DeleteListFiles. DownloadComplete calls
        ' this before GetFilesZip.
        Directory.CreateDirectory(Path.GetTempPath() & _DataBmonitor.Version)
        ClassCompression.DesComprimirArchivos(Path.GetTempPath(), Path.GetTempPath() & _DataBmonitor.Version & "\", _DataBmonitor.Version & ".zip")

        If DeleteFiles.ExistFile(Path.GetTempPath() & _DataBmonitor.Version) Then
            Dim filesYouWantToDelete As ClassFiles() = DeleteFiles.getNameList(Path.GetTempPath() & _DataBmonitor.Version & "\")
            DeleteFiles.DeleteListFiles(filesYouWantToDelete, pathDestiny)
        End If
    End Sub

    Private Sub GetFilesZip()
        ' Extracts the same zip directly into c:\sonda\.
        ClassCompression.DesComprimirArchivos(System.IO.Path.GetTempPath(), pathDestiny, _DataBmonitor.Version + ".zip")
    End Sub

    Private Sub StartDownload()
        ' Shared by ProcessUpgrade and Retry.
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Dim offSonda As Boolean = False


    'False to not initialize sonda
    Private Sub TaldenoFormUpgrade_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If offSonda Then
            HandleSonda.InitializeSonda()
        End If

    End Sub

    Private Sub GetDataBmonitor()


    End Sub

    Private Sub btnRetry_Click(sender As Object, e As EventArgs) Handles btnRetry.Click
        ' Disabled until DownloadComplete(True) enables it again.
        btnRetry.Enabled = False
        StartDownload()
    End Sub
End Class
