Imports System.Runtime.InteropServices

Namespace Files
''' <summary>The WIN32_FIND_DATA record that FindFirstFile fills.</summary>
<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> Friend Class FindData
    Public fileAttributes As Integer
    Public creationTime As ComTypes.FILETIME
    Public lastAccessTime As ComTypes.FILETIME
    Public lastWriteTime As ComTypes.FILETIME
    ''' <summary>
    ''' The file size is split into two 32-bit halves. The full length is nFileSizeHigh * 2^32 plus
    ''' nFileSizeLow read as unsigned, because Integer is signed.
    ''' </summary>
    Public nFileSizeHigh As Integer
    Public nFileSizeLow As Integer
    Public dwReserved0 As Integer
    Public dwReserved1 As Integer
    ''' <summary>
    ''' Both names are fixed-size buffers inside the record, with 260 and 14 characters, so longer
    ''' names cannot be held.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public fileName As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)> Public alternateFileName As String
End Class
End Namespace
