'Una prueba por trabajo del programa, a traves de sus propios formularios
Public Class JobTests
    <Fact>
    Sub StartOpensFormInitialWithTheSettings()
        WriteSettings("1.2.3")
        Dim initial As New FormInitial()
        initial.Show()
        ' The form keeps its settings in a non-public instance field named DataBmonitor, so the
        ' test reads it by reflection once Show has run the form's Load.
        Dim data As ClassDataBmonitor = GetType(FormInitial).GetField("DataBmonitor", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(initial)
        initial.Close()
        Assert.Equal("Upgrade Automatico - Version: 1.0.0", initial.Text)
        Assert.Equal("http://127.0.0.1:" & Port & "/install/", data.URL)
        Assert.Equal("1.2.3", data.Version)
        ' Version is VERSION_QOE from the host ini, while CurrentVersion is the first line of
        ' version.ini, which WriteSettings sets to 1.0.0.
        Assert.Equal("1.0.0", data.CurrentVersion)
    End Sub

    <Fact>
    Sub ManualUpgradeDownloadsAndAppliesThePackage()
        Serve()
        WriteSettings("1.2.3")
        Dim initial As New FormInitial()
        initial.Show()
        ' The click only returns once the upgrade ends, so the timer in WhileOpen must close the
        ' completion message for the test to go on.
        WhileOpen(Sub() initial.ButtonDWL.PerformClick(),
                  Sub(form)
                      If form.Text = "¡Completado!" Then form.Close()
                  End Sub)
        initial.Close()
        ' The served package holds bin/prog.txt and leeme.txt, plus a deletefiles.txt naming
        ' viejo.txt. So the first file is extracted with its name as content, and the old file is
        ' removed.
        Assert.Equal("bin/prog.txt", File.ReadAllText("c:\sonda\bin/prog.txt"))
        Assert.True(File.Exists("c:\sonda\leeme.txt"))
        Assert.False(File.Exists("c:\sonda\viejo.txt"))
    End Sub

    <Fact>
    Sub ManualUpgradeRefusesWrongVersionsAndRetriesAFailedDownload()
        Serve()
        WriteSettings("1.2.3")
        Dim initial As New FormInitial()
        initial.Show()
        Dim errors, retries As Integer
        Dim onTick = Sub(form As Form)
                         Dim upgrade = TryCast(form, TaldenoFormUpgrade)
                         If form.Text = "Error" Then
                             errors += 1
                             form.Close()
                         ElseIf upgrade IsNot Nothing AndAlso upgrade.btnRetry.Enabled AndAlso retries < errors Then
                             retries += 1
                             If retries = 1 Then upgrade.btnRetry.PerformClick() Else upgrade.btnCancel.PerformClick()
                         End If
                     End Sub
        For Each version In {"1.2", "1.0.0"}
            initial.TextBox1.Text = version
            WhileOpen(Sub() initial.ButtonDWL.PerformClick(), onTick)
        Next
        ' Both "1.2" and "1.0.0" end in an error message without the upgrade form offering a
        ' retry, so errors is 2 and retries stays 0.
        Assert.Equal(2, errors)
        Assert.Equal(0, retries)
        initial.TextBox1.Text = "9.9.9"
        WhileOpen(Sub() initial.ButtonDWL.PerformClick(), onTick)
        initial.Close()
        ' The server answers 404 for 9.9.9. The first error is retried and the second cancelled,
        ' so errors goes from 2 to 4 and retries from 0 to 2.
        Assert.Equal(4, errors)
        Assert.Equal(2, retries)
    End Sub

    <Fact>
    Sub AutomaticUpgradeAppliesANewVersionAndSkipsTheSameOne()
        Serve()
        WriteSettings("1.2.3")
        Assert.Equal(0, RunAutomatic())
        Assert.True(File.Exists("c:\sonda\leeme.txt"))
        Assert.False(File.Exists("c:\sonda\viejo.txt"))
        WriteSettings("1.0.0")
        ' VERSION_QOE 1.0.0 equals the first line of version.ini, so the run logs "Misma Version",
        ' still exits with 0 and leaves viejo.txt in place.
        Assert.Equal(0, RunAutomatic())
        Assert.EndsWith("Error=Misma Version", LogText().TrimEnd())
        Assert.True(File.Exists("c:\sonda\viejo.txt"))
    End Sub

    'Arranca el programa como lo hace el README: DrameVio auto, en la carpeta de trabajo
    Private Function RunAutomatic() As Integer
        Dim program = Process.Start(New ProcessStartInfo("mono", """" & GetType(FormAutomatic).Assembly.Location & """ auto") With {.UseShellExecute = False})
        ' The separate process gets up to 20 seconds, and a hang fails the test instead of
        ' blocking it.
        Assert.True(program.WaitForExit(20000))
        Return program.ExitCode
    End Function
End Class
