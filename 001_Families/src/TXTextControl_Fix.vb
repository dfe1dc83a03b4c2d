Imports System.Runtime.InteropServices

#Region "   General structures"

''' <summary>
''' Fields below are laid out in declaration order; reordering them changes the native record.
''' </summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
Friend Class NativeFilePath
    Public Sub New(ByVal _filePath As String)
        ' size of NativeFilePath
        Me.size = Marshal.SizeOf(GetType(NativeFilePath))
        ' reserved parameters
        Me.res1 = IntPtr.Zero
        ' reference number
        Me.refNum = IntPtr.Zero
        ' file path to write the data to
        Me.lpFilePath = Marshal.StringToCoTaskMemAuto(_filePath)
    End Sub
    ''' <summary>
    ''' Frees the constructor's path string; Finally still runs the base finalizer if that throws.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Try
            Marshal.FreeCoTaskMem(Me.lpFilePath)
        Finally
            MyBase.Finalize()
        End Try
    End Sub
    ' total size of the structure
    Private size As Integer
    ' file path to write the data to
    Private lpFilePath As IntPtr
    ' reserved parameters
    Private res1 As IntPtr
    ' reference number
    Private refNum As IntPtr
End Class

#End Region

#Region "   Read from file structures"

<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
Friend Class NativeFileStruct
    Public Sub New(ByVal _fileName As String)
        ' size of NativeFileStruct
        Me.size = Marshal.SizeOf(GetType(NativeFileStruct))
        ' pointer to source
        Me.lpSource = IntPtr.Zero
        ' pointer to the callback function
        Me.lpCallBack = IntPtr.Zero
        ' never changing data
        Me.nType = 2
        Me.dwReserved = 0
        Me.nFlags = 1
        Me.dwReserved2 = 0
        Me.refNum = IntPtr.Zero
        ' reserved parameters
        Me.lpExtendedFilter = Nothing
        ' buffer size
        Me.dwBufferSize = 256
        ' user defined data
        Me.dwUserData = 0

        ' set up Parameter structure
        Dim lpParameter As New NativeFilePath(_fileName)

        ' Marshal same structure to memory
        Me.lpParameters = Marshal.AllocCoTaskMem(Marshal.SizeOf( _
            GetType(NativeFilePath)))
        ' False: the block is freshly allocated, so there is no old structure to free.
        Marshal.StructureToPtr(lpParameter, Me.lpParameters, False)
        ' the marshaled copy now owns the path string; it is freed in Finalize below
        GC.SuppressFinalize(lpParameter)

    End Sub

    Protected Overrides Sub Finalize()
        Try
            ' free memory
            If Me.lpParameters <> IntPtr.Zero Then
                Marshal.FreeCoTaskMem(Marshal.ReadIntPtr(Me.lpParameters, _
                    Marshal.OffsetOf(GetType(NativeFilePath), "lpFilePath").ToInt32()))
            End If
            Marshal.FreeCoTaskMem(Me.lpParameters)
        Finally
            MyBase.Finalize()
        End Try
    End Sub

    Private size As Integer
    Private lpSource As IntPtr
    Private lpCallBack As IntPtr
    Private nType As Integer
    Private refNum As IntPtr
    Private nFlags As Integer
    Private lpParameters As IntPtr
    ''' <summary>
    ''' Long is 64-bit in Visual Basic, so each dw field takes eight bytes.
    ''' </summary>
    Private dwReserved As Long
    ''' <summary>
    ''' Marshaled as a Unicode string pointer; Nothing becomes a null pointer.
    ''' </summary>
    Private lpExtendedFilter As String
    Private dwBufferSize As Long
    Private dwReserved2 As Long
    Private dwUserData As Long
End Class

#End Region

''' <summary>
''' Private constructor blocks instantiation.
''' </summary>
Friend NotInheritable Class StaticNativeHandles
    Private Shared ReadOnly handle As IntPtr

    Private Sub New()
    End Sub
End Class
