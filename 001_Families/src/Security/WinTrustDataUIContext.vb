Namespace Security

    Namespace WinTrust

        ''' <summary>
        ''' Signals if the WinVerifyTrust function is being called from the Windows Installer verification point or from the EXE verification point. 
        ''' </summary>
        Friend Enum WinTrustDataUIContext As UInteger

            ''' <summary>
            ''' The WinVerifyTrust function is being called from the EXE verification point.
            ''' </summary>
            Execute = 0

            ''' <summary>
            ''' The WinVerifyTrust function is being called from the Windows Installer verification point.
            ''' </summary>
            Install = 1
        End Enum

    End Namespace

End Namespace
