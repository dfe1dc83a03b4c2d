Imports System.Runtime.InteropServices

Namespace Security

    Namespace WinTrust

        ''' <summary>
        ''' Checks the Authenticode signature embedded in a file through WinVerifyTrust (wintrust.dll).
        ''' </summary>
        Friend NotInheritable Class WinTrust

            ' WINTRUST_ACTION_GENERIC_VERIFY_V2
            Private Shared ReadOnly GenericVerifyV2 As New Guid("00AAC56B-CD44-11d0-8CC2-00C04FC295EE")
            ''' <summary>
            ''' Written to dwUnionChoice together with pFile, so WinVerifyTrust reads that pointer
            ''' as a WinTrustFileInfo; the two must change together.
            ''' </summary>
            Private Const ChoiceFile As UInteger = 1

            ''' <summary>
            ''' Unicode marshalling sends pcwszFilePath as a wide-character string, and the fields
            ''' stay in native order, so none may be reordered or added.
            ''' </summary>
            <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
            Private Structure WinTrustFileInfo
                Public cbStruct As UInteger
                Public pcwszFilePath As String
                Public hFile As IntPtr
                Public pgKnownSubject As IntPtr
            End Structure

            ''' <summary>
            ''' Sequential layout keeps the native field order and sizes; cbStruct carries the
            ''' marshalled size of this layout, so adding or removing a field changes what the API
            ''' receives.
            ''' </summary>
            <StructLayout(LayoutKind.Sequential)> _
            Private Structure WinTrustData
                Public cbStruct As UInteger
                Public pPolicyCallbackData As IntPtr
                Public pSIPClientData As IntPtr
                Public dwUIChoice As WinTrustDataUIChoice
                Public fdwRevocationChecks As UInteger
                Public dwUnionChoice As UInteger
                Public pFile As IntPtr
                Public dwStateAction As UInteger
                Public hWVTStateData As IntPtr
                Public pwszURLReference As IntPtr
                Public dwProvFlags As UInteger
                Public dwUIContext As WinTrustDataUIContext
            End Structure

            ''' <summary>
            ''' LPStruct passes the Guid by pointer, and ByRef passes a pointer to the data block,
            ''' which is how the native function takes both.
            ''' </summary>
            <DllImport("wintrust.dll", CharSet:=CharSet.Unicode)> _
            Private Shared Function WinVerifyTrust(ByVal hwnd As IntPtr, <MarshalAs(UnmanagedType.LPStruct)> ByVal pgActionID As Guid, ByRef pWVTData As WinTrustData) As WinVerifyTrustResult
            End Function

            ''' <summary>
            ''' Builds the file info in unmanaged memory, points the trust data at it and returns
            ''' True only when the call yields Success; every other result gives False. No window
            ''' handle is passed, and the revocation, state-action and provider-flag fields keep
            ''' their zero defaults.
            ''' </summary>
            Public Shared Function VerifyEmbeddedSignature(ByVal filePath As String) As Boolean
                Dim fileInfo As New WinTrustFileInfo
                fileInfo.cbStruct = CUInt(Marshal.SizeOf(GetType(WinTrustFileInfo)))
                fileInfo.pcwszFilePath = filePath
                Dim pFile As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(WinTrustFileInfo)))
                Try
                    ' False because the block was just allocated and holds no earlier structure to
                    ' free.
                    Marshal.StructureToPtr(fileInfo, pFile, False)
                    Dim data As New WinTrustData
                    data.cbStruct = CUInt(Marshal.SizeOf(GetType(WinTrustData)))
                    data.dwUIChoice = WinTrustDataUIChoice.None
                    data.dwUnionChoice = ChoiceFile
                    data.pFile = pFile
                    data.dwUIContext = WinTrustDataUIContext.Execute
                    Return WinVerifyTrust(IntPtr.Zero, GenericVerifyV2, data) = WinVerifyTrustResult.Success
                Finally
                    ' DestroyStructure frees the unmanaged copy of the path string that
                    ' StructureToPtr made, so it has to run before FreeHGlobal releases the block
                    ' holding that pointer.
                    Marshal.DestroyStructure(pFile, GetType(WinTrustFileInfo))
                    Marshal.FreeHGlobal(pFile)
                End Try
            End Function

        End Class

    End Namespace

End Namespace
