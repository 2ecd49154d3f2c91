Imports System.IO
Imports System.Threading
Imports System.Net

Public Class FormAutomatic
    Const MaxArraySpeedLength As Integer = 1000 'Ultimos 1000 registros de velocidad
    ''' <summary>
    ''' The array is declared with upper bound MaxArraySpeedLength, so it has 1001 slots (0 to
    ''' 1000); InitializeAVGSpeed and GetAVGSpeed only loop over 0 to 999.
    ''' </summary>
    Dim AVGSpeed(MaxArraySpeedLength) As Integer 'Variable llena de 0 de tamaño Maximo
    ''' <summary>
    ''' Filled only by getPathFile, which copies DataBmonitor into it, so it is Nothing until
    ''' FormAutomatic_Load has called getPathFile.
    ''' </summary>
    Dim _DataBmonitor As ClassDataBmonitor

    Private pathFileWeb As String
    Private pathFileLocal As String
    Private pathDestiny As String = "c:\sonda\"
    Private MainDirectory As String = "c:\sonda"

    Private DataBmonitor As ClassDataBmonitor

    ''' <summary>
    ''' Retry state: FlagError is set by the worker or by DownloadComplete, then read and cleared in
    ''' RunWorkerCompleted, which counts Retrys up toward AllRetry.
    ''' </summary>
    Public Const AllRetry As Integer = 10
    Private Retrys As Integer = 0
    Private FlagError As Boolean = False
    Private offSonda As Boolean = False

#Region "Download Archives Section"
    Delegate Sub DownloadCompleteSafe(ByVal cancelled As Boolean)
    Delegate Sub ChangeTextsSafe(ByVal length As Long, ByVal position As Integer, ByVal percent As Integer, ByVal speed As Double)

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Send WebRequest to the URL
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse

        Try
            ' Any failure to create the request or get the response lands in the Catch. It flags
            ' the error, runs DownloadComplete(True) on the UI thread and returns, so
            ' RunWorkerCompleted can schedule a retry.
            request = WebRequest.Create(pathFileWeb)
            response = request.GetResponse
        Catch ex As Exception
            HandleLog.WriteLog("Error", "No Existe el Archivo o Error en el Servidor remoto")
            FlagError = True
            Dim callDLC As DownloadCompleteSafe = AddressOf Me.DownloadComplete
            ' Invoca el delegado de una forma segura y pasa el texto como parámetro.
            ' Se puede Invocar a cualquier metodo de cualquier clase dentro del 
            ' mismo thread (la propia clase del formulario u otras clases).
            Me.Invoke(callDLC, True)
            Exit Sub
        End Try

        ' Gather Information about Download
        Dim total As Long = response.ContentLength

        ' FileMode.Create overwrites any earlier partial zip of the same version in the temp
        ' folder.
        Dim fs As New FileStream(pathFileLocal, FileMode.Create)

        Dim sw As New Stopwatch
        Dim speed As Double = -1
        Dim curTimer As Integer = 0
        Dim percent As Short = 0
        Dim pos As Integer = 0
        Dim pivote As Integer = 0
        ' Clears the speed samples so each attempt starts its average from zero.
        InitializeAVGSpeed()

        Try
            ' READ 4 KB FROM SERVER PER CYCLE
            Do While Not BackgroundWorker1.CancellationPending
                ' Start the stopwatch
                sw.Start()
                ' 4096
                Dim read(4095) As Byte
                ' BufferStream(Bytes Length)
                Dim count As Integer = response.GetResponseStream.Read(read, 0, read.Length)
                ' Sum to current position within the stream
                pos += count
                ' ContentLength is -1 when the server sends no length, hence the guard. The Double
                ' result is narrowed to Short: pos 2048 of total 4096 gives 50.
                If total > 0 Then percent = pos / total * 100

                ' Read returns 0 only at end of stream, which is the normal exit for a completed
                ' download.
                If count = 0 Then
                    Exit Do
                End If
                fs.Write(read, 0, count)

                ' The stopwatch is started and stopped around each read and write without a reset,
                ' so it adds up the time of five cycles before the speed is sampled.
                sw.Stop()

                'Increment curTimer
                curTimer += 1
                'Every 5 loops recalculate 
                If curTimer >= 5 Then
                    'Estimate Speed
                    speed = Me.GetAVGSpeed(pivote, 20480 / (sw.ElapsedMilliseconds / 1000))

                    'Restart values
                    If pivote >= MaxArraySpeedLength Then
                        ' Wraps the sample slot so the oldest sample gets overwritten.
                        pivote = 0
                    Else
                        pivote += 1
                    End If
                    sw.Reset()
                    curTimer = 0

                End If

                Application.DoEvents()
            Loop
            ' CLOSES STREAMS 
            response.GetResponseStream.Close()
            fs.Close()

            ' The loop also ends when cancellation is pending. In that case the partial file is
            ' removed and the cancel path of DownloadComplete runs.
            If BackgroundWorker1.CancellationPending Then
                ' DELETES FILE
                System.IO.File.Delete(pathFileLocal)

                Dim DLD As New DownloadCompleteSafe(AddressOf Me.DownloadComplete)
                ' Invoca el delegado de una forma segura y pasa el texto como parámetro.
                ' Se puede Invocar a cualquier metodo de cualquier clase dentro del 
                ' mismo thread (la propia clase del formulario u otras clases).
                Me.Invoke(DLD, True)
            Else
                ' NOTIFY DOWNLOAD COMPLETION
                Dim DLD As New DownloadCompleteSafe(AddressOf Me.DownloadComplete)
                ' Invoca el delegado de una forma segura y pasa el texto como parámetro.
                Me.Invoke(DLD, False)
            End If
            'Catch en caso de error
        Catch ex As Exception
            ' This path does not call DownloadComplete. FlagError alone makes RunWorkerCompleted
            ' retry once the 5-second pause ends and DoWork returns.
            FlagError = True
            fs.Close()
            response.Close()
            Me.ListBox1.Items.Add("Error al descargar, Abrir nuevamente la aplicacion")
            Me.ListBox1.Items.Add("Error: " + ex.ToString())
            Application.DoEvents()
            Thread.Sleep(5000)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Me.Invoke, so the worker waits until it finishes. On success,
    ''' DeleteFileSonda has to run before GetFilesZip, so that old copies are removed before the new
    ''' ones are extracted.
    ''' </summary>
    Sub DownloadComplete(ByVal cancelled As Boolean)
        If cancelled = True Then
            HandleLog.WriteLog("Error", "ERROR AL DESCARGAR DESDE " & pathFileWeb)
            Me.ListBox1.Items.Add("ERROR AL DESCARGAR DESDE " & pathFileWeb)

            ' Retrys is incremented only later, in RunWorkerCompleted, so the first failure shows
            ' "Reintento 0 de 10".
            HandleLog.WriteLog("Error", "Reintento " & Me.Retrys & " de " & Me.AllRetry)
            Me.ListBox1.Items.Add("Reintento " & Me.Retrys & " de " & Me.AllRetry)

            HandleLog.WriteLog("Error", "Error al descargar " & pathFileWeb)
            FlagError = True
        Else
            'Buenas noticias
            Me.ListBox1.Items.Add("Completada la descarga desde " & pathFileWeb)
            'Hay que borrar el Respaldo anterior
            DeleteFileSonda()

            HandleLog.WriteLog("Secuencia", "Inicio Zip")
            GetFilesZip()
            Me.ListBox1.Items.Add("Completado el copiado")
            ' Closing the form raises FormClosing, which calls HandleSonda.InitializeSonda.
            Me.Close()
        End If
    End Sub

    Sub InitializeAVGSpeed()
        For i As Integer = 0 To MaxArraySpeedLength - 1
            AVGSpeed(i) = 0
        Next
    End Sub

    ''' <summary>
    ''' Stores Value in slot Pivote and returns the sum of slots 0 to 999 divided by 1000. Empty
    ''' slots count as zero, so one sample of 40960 averages to about 41.
    ''' </summary>
    Public Function GetAVGSpeed(ByVal Pivote As Integer, ByVal Value As Double) As Integer
        Dim TotalAVG As Long = 0
        If Not (Double.IsInfinity(Value)) Then
            AVGSpeed(Pivote) = Value
        End If
        For i As Integer = 0 To MaxArraySpeedLength - 1
            TotalAVG += AVGSpeed(i)
        Next
        Return TotalAVG / MaxArraySpeedLength
    End Function

#End Region

    Private Sub ProcessUpgrade()
        HandleSonda.CloseSonda()
        StartDownload(True)
    End Sub

    ''' <summary>
    ''' Removes the dots and compares the results as integers. "1.2.3" against "1.2.4" compares 123
    ''' with 124 and returns -1. Convert.ToInt32 throws on text that is not a number.
    ''' </summary>
    Private Function CompareVersion() As Integer
        Dim CurrentVersionNumbers As String = _DataBmonitor.CurrentVersion.Replace(".", "")
        Dim NewVersionNumbers As String = _DataBmonitor.Version.Replace(".", "")
        If (Convert.ToInt32(CurrentVersionNumbers) < Convert.ToInt32(NewVersionNumbers)) Then
            'HAY QUE ACTUALIZAR
            Return -1
        Else
            'NO HAY NADA QUE HACER
            Return 0
        End If
    End Function

    Private Sub DeleteFileSonda()
        ' Extracts the downloaded zip into a folder in the temp path named after the version. Each
        ' file name listed from that folder is then deleted from pathDestiny.
        Directory.CreateDirectory(System.IO.Path.GetTempPath() & _DataBmonitor.Version)
        ClassCompression.DesComprimirArchivos(System.IO.Path.GetTempPath(), (System.IO.Path.GetTempPath() & _DataBmonitor.Version & "\"), _DataBmonitor.Version + ".zip")
        If (DeleteFiles.ExistFile(System.IO.Path.GetTempPath() & _DataBmonitor.Version)) Then
            Dim filesYouWantToDelete As ClassFiles() = DeleteFiles.getNameList((System.IO.Path.GetTempPath() & _DataBmonitor.Version & "\"))
            DeleteFiles.DeleteListFiles(filesYouWantToDelete, pathDestiny)
        End If
    End Sub

    Private Sub GetFilesZip()
        ClassCompression.DesComprimirArchivos(System.IO.Path.GetTempPath(), pathDestiny, _DataBmonitor.Version + ".zip")
    End Sub

    ''' <summary>
    ''' RunWorkerAsync throws while the worker is busy. The retry path calls this from
    ''' RunWorkerCompleted, after DoWork has returned.
    ''' </summary>
    Private Sub StartDownload(ByVal iniciar As Boolean)
        If iniciar Then
            BackgroundWorker1.RunWorkerAsync()
        End If
    End Sub

    Private Sub FormAutomatic_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        HandleSonda.InitializeSonda()
    End Sub

    ''' <summary>
    ''' Accepts non-empty text with exactly one or three dot-separated parts: "1.2.3" and "7" pass,
    ''' while "1.2" and "" fail.
    ''' </summary>
    Private Function IsFormat(ByVal str As String) As Boolean
        Dim splitString As String() = str.Split(".")
        If str <> "" Then
            If splitString.Length = 3 Or splitString.Length = 1 Then
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub FormAutomatic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = "Upgrade Automatico - Version: 1.0.0"

        ' HandleSonda.CloseSonda runs before any download, and FormClosing calls
        ' HandleSonda.InitializeSonda to pair with it.
        HandleSonda.CloseSonda()

        HandleFolder.CreateMainDirectory(MainDirectory)
        DataBmonitor = HandleDataVersion.getDataBmonitor()
        ' Must run before _DataBmonitor is read on the next lines, because it assigns that field
        ' and builds both paths.
        getPathFile()
        Try
            ' A plain string comparison. Equal versions log and exit without downloading.
            If _DataBmonitor.Version <> _DataBmonitor.CurrentVersion Then
                If IsFormat(DataBmonitor.Version) Then
                    Me.ListBox1.Items.Add("Comenzando la Descarga...")
                    HandleLog.WriteLog("Upgrade", "Comienza la descarga")
                    HandleLog.WriteLog("Upgrade", "Server: " & Me.pathFileWeb)
                    StartDownload(True)
                Else
                    HandleLog.WriteLog("Error", "Formato de version erroneo")
                    Me.ListBox1.Items.Add("Formato de version erroneo, Ejemplo: 1.2.3 o Vacio")
                    Thread.Sleep(2000)
                    Application.Exit()
                End If
            Else
                HandleLog.WriteLog("Error", "Misma Version")
                offSonda = False
                Application.Exit()
            End If

        Catch ex As Exception
            HandleLog.WriteLog("Error", "Error: " + ex.ToString())
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' The version and ".zip" are appended directly to the URL, so the URL needs a trailing
    ''' separator. For version 1.2.3 the file is saved as 1.2.3.zip in the temp path, which
    ''' GetTempPath returns with a trailing backslash.
    ''' </summary>
    Private Sub getPathFile()
        _DataBmonitor = DataBmonitor
        pathFileWeb = _DataBmonitor.URL & _DataBmonitor.Version & ".zip"
        pathFileLocal = System.IO.Path.GetTempPath() & _DataBmonitor.Version & ".zip"
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' While Retrys is below 10, a flagged error clears the flag, counts the retry, pauses 5
        ' seconds and restarts the worker. The first attempt plus up to ten retries run, and once
        ' Retrys reaches 10 any completion takes the final branch and exits.
        If AllRetry > Retrys Then
            If FlagError Then
                HandleLog.WriteLog("Error", "Error reintentar download")
                FlagError = False
                Retrys = Retrys + 1
                Thread.Sleep(5000)
                StartDownload(True)
            Else
                Application.DoEvents()
                HandleLog.WriteLog("UPDATE", "Finalizado y almacenado")
                Me.ListBox1.Items.Add("Descarga Finalizada y almacenada en c:\Sonda!!!")
                Application.DoEvents()
                Thread.Sleep(5000)
                Application.Exit()
            End If
        Else
            HandleLog.WriteLog("UPDATE", "No se pudo descargar Actualizacion")
            Application.Exit()
        End If
    End Sub
End Class
