Namespace Security

    Namespace WinTrust

        ''' <summary>
        ''' Specifies the UI to be displayed to the user.
        ''' </summary>
        Friend Enum WinTrustDataUIChoice As UInteger

            ''' <summary>
            ''' Displays all UI. This is the default value.
            ''' </summary>
            All = 1

            ''' <summary>
            ''' Displays no UI.
            ''' </summary>
            None = 2

            ''' <summary>
            ''' Displays UI only if the trust provider encounters an intermediate CA error 
            ''' (signed by an authority not on the machine's list of trusted authorities) - the user is asked whether or not to trust the file.
            ''' </summary>
            NoBad = 3

            ''' <summary>
            ''' Displays UI only if the trust provider encounters a revoked certificate 
            ''' - the user is asked whether or not to trust the file.
            ''' </summary>
            NoGood = 4
        End Enum

    End Namespace

End Namespace
