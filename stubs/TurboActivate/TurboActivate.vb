' Stand-in for the TurboActivate licence service (its .NET wrapper and native library).
' No licence can be had here: every check refuses, so the program stays in evaluation mode.

Public Enum IsGenuineResult
    Genuine
    GenuineFeaturesChanged
    NotGenuine
    InternetError
End Enum

Public Class TurboActivateException
    Inherits Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
End Class

Public Class TurboActivate

    Public Enum TA_Flags As UInteger
        TA_SYSTEM = 1
        TA_USER = 2
    End Enum

    Public Shared VersionGUID As String

    Public Shared Function IsGenuine(ByVal daysBetweenChecks As UInteger, ByVal graceDaysOnInetErr As UInteger, ByVal skipOffline As Boolean, ByVal offlineShowInetErr As Boolean) As IsGenuineResult
        Return IsGenuineResult.NotGenuine
    End Function

    Public Shared Function IsActivated() As Boolean
        Return False
    End Function

    Public Shared Sub Deactivate(ByVal eraseProductKey As Boolean)
        Throw New TurboActivateException("The product is not activated.")
    End Sub

    ' No product key is ever activated, so no feature is ever present.
    Public Shared Function GetFeatureValue(ByVal featureName As String) As String
        Return String.Empty
    End Function

    ' The trial needs no record here: evaluation mode is the only mode there is.
    Public Shared Sub UseTrial(ByVal flags As TA_Flags)
    End Sub
End Class
