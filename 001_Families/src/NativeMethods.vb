Imports System.Runtime.InteropServices

''' <summary>
''' Declares kernel32 entry points with Declare and the sequential structures they fill in by
''' reference.
''' </summary>
Module NativeMethods
    Public Reserved As Short
    ''' <summary>
    ''' Holds the structure passed to GetVersionEx; Win32 expects OsVersionInfoSize to be set to the
    ''' structure size before the call.
    ''' </summary>
    Friend OsVersion As OsVersionInfo

    Public Declare Sub GetSystemInfo Lib "kernel32" (ByRef lpSystemInfo As SystemInfo)
    ''' <summary>
    ''' The ANSI alias fits CsdVersion being marshalled as a 128-character ByValTStr.
    ''' </summary>
    Public Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As OsVersionInfo) As Integer
    ''' <summary>
    ''' Free bytes come from multiplying the outputs: 8 sectors per cluster × 512 bytes per sector ×
    ''' 1000 free clusters = 4,096,000 bytes.
    ''' </summary>
    Public Declare Function GetDiskFreeSpace Lib "kernel32" Alias "GetDiskFreeSpaceA" (ByRef lpRootPathName As String, ByRef lpSectorsPerCluster As Integer, ByRef lpBytesPerSector As Integer, ByRef lpNumberOfFreeClusters As Integer, ByRef lpTotalNumberOfClusters As Integer) As Integer

    ''' <summary>
    ''' The order and width of the fields fix the memory layout that kernel32 writes into, so fields
    ''' must not be reordered or resized.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SystemInfo
        Public OemId As Integer
        Public PageSize As Integer
        Public MinimumApplicationAddress As Integer
        Public MaximumApplicationAddress As Integer
        Public ActiveProcessorMask As Integer
        Public NumberOfProcessors As Integer
        Public ProcessorType As Integer
        Public AllocationGranularity As Integer
        Public ProcessorLevel As Short
        Public ProcessorRevision As Short
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure OsVersionInfo
        Public OsVersionInfoSize As Integer
        Public MajorVersion As Integer
        Public MinorVersion As Integer
        Public BuildNumber As Integer
        Public PlatformId As Integer
        <VBFixedString(128), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=128)> Public CsdVersion As String
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure IntPair
        Public First As Integer
        Public Second As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure DiskInfoBuffer
        Public Length As Integer
        <VBFixedArray(2)> Public Prefix As Byte()
        <VBFixedArray(12)> Public Data As Byte()

        ''' <summary>
        ''' VB bounds are inclusive, so Prefix gets 3 elements and Data gets 13; both arrays are
        ''' Nothing until Initialize is called.
        ''' </summary>
        Public Sub Initialize()
            ReDim Prefix(2)
            ReDim Data(12)
        End Sub

    End Structure

End Module
