''' <summary>
''' Stops and restarts the monitoring service: CloseSonda stops WatchDogService and then force-kills
''' a fixed set of processes, and InitializeSonda starts the service again.
''' </summary>
Module HandleSonda

    Sub CloseSonda()
        ' The True argument waits for each hidden command to finish before the next one runs.
        Shell("net stop WatchDogService", vbHide, True)

        Shell("taskkill /F /IM curl.exe", vbHide, True)

        Shell("taskkill /F /IM fping.exe", vbHide, True)

        Shell("taskkill /F /IM dig.exe", vbHide, True)

        Shell("taskkill /F /IM Sonda.exe", vbHide, True)

        Shell("taskkill /F /IM dw20.exe", vbHide, True)

        Shell("taskkill /F /IM WerFault.exe", vbHide, True)

        Shell("taskkill /F /IM KillALot.exe", vbHide, True)

    End Sub

    Sub InitializeSonda()
        Shell("net start WatchDogService", vbHide, True)
    End Sub

End Module
