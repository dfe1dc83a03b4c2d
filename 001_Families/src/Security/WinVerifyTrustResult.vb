Namespace Security

    Namespace WinTrust

        '''<note>For a list of all the possible return codes see winerror.h in the Windows SDK tools or the following MSDN article: http://msdn.microsoft.com/en-us/library/ms944004.aspx. </note>
        Friend Enum WinVerifyTrustResult As Integer
            ''' <summary>
            ''' The Windows Authenticode Policy Provider succeeded. 
            ''' </summary>
            ''' <returns><c>The file is signed and the signature was verified.</c></returns>
            Success = 0

            ''' <summary>
            ''' The Windows Authenticode Policy Provider (pguidActionID) not recognized, or hwnd not NULL, or pWVTData null, or pWVTData.dwStateAction not valid.
            ''' </summary>
            ProviderUnknown = -2146762751

            ''' <summary>
            ''' The Windows Authenticode Policy Provider (pguidActionID) check is not defined for the specified pSubject type.
            ''' </summary>
            ActionUnknown = -2146762750

            ''' <summary>
            ''' The subject form specified is not one supported by the Windows Authenticode Policy Provider, or pWVTData.dwUnionChoice is not valid.
            ''' </summary>
            SubjectFormUnknown = -2146762749

            ''' <summary>
            ''' The subject failed the specified verification action. 
            ''' </summary>
            ''' <returns><c>The file is not signed.</c></returns>
            SubjectNotTrusted = -2146762748
        End Enum

    End Namespace

End Namespace
