Option Strict On
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Namespace Files
''' <summary>Параметры поиска файлов</summary>
''' <remarks>
''' The dwFileAttributes member can be a combination of the following file attributes.
''' FILE_ATTRIBUTE_READONLY 0x00000001  The file is read only. Applications can read the file, but cannot write to or delete it.
''' FILE_ATTRIBUTE_HIDDEN   0x00000002  The file is hidden. Do not include it in an ordinary directory listing.
''' FILE_ATTRIBUTE_SYSTEM   0x00000004  The file is part of the operating system or is used exclusively by it.
''' FILE_ATTRIBUTE_DIRECTORY    0x00000010  The file is a directory.
''' FILE_ATTRIBUTE_ARCHIVE  0x00000020  The file is an archive file. Applications use this attribute to mark files for backup or removal.
''' FILE_ATTRIBUTE_NORMAL   0x00000080  The file has no other attributes. The attribute is valid only if used alone.
''' FILE_ATTRIBUTE_TEMPORARY    0x00000100  The file is being used for temporary storage.
''' FILE_ATTRIBUTE_COMPRESSED   0x00000800  The file or directory is compressed. For a file, this means that all of the data in the file is compressed.
''' FILE_ATTRIBUTE_OFFLINE  0x00001000  The data of the file is not immediately available. Indicates that the file data has been physically moved to offline storage.
''' FILE_ATTRIBUTE_REPARSE_POINT    0x00000400  The file has an associated reparse point.
''' FILE_ATTRIBUTE_SPARSE_FILE  0x00000200  The file is a sparse file.
''' </remarks>
<ComVisible(False)> Friend Class FindFileWrap
    '==== C O N S T A N T S ==(START)== 
    '==== C O N S T A N T S ==( E N D )== 

    '==== E N U M S ==(START)== 
    '==== E N U M S ==( E N D )== 

    '==== F U N C T I O N S ==( P R O T O T Y P E S )== 
    <DllImport("kernel32.dll", EntryPoint:="FindFirstFile", CharSet:=CharSet.Auto, SetLastError:=True)> Public Shared Function FindFirstFile(ByVal fileName As String, <[In](), Out()> ByVal findFileData As FindData) As IntPtr
    End Function
    ''' <summary>
    ''' Continues a search opened by FindFirstFile. SetLastError lets Marshal.GetLastWin32Error
    ''' report why a call failed, and the In and Out attributes copy the found entry back into the
    ''' caller's findFileData.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="FindNextFile", CharSet:=CharSet.Auto, SetLastError:=True)> Public Shared Function FindNextFile(ByVal hFindFile As IntPtr, <[In](), Out()> ByVal findFileData As FindData) As Boolean
    End Function
    ''' <summary>
    ''' Closes a search handle returned by FindFirstFile. Each handle from a successful search must
    ''' be closed once, or the search stays open for the life of the process.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="FindClose", CharSet:=CharSet.Auto, SetLastError:=True)> Public Shared Function FindClose(ByVal hFindFile As IntPtr) As Integer
    End Function
    '==== (END) F U N C T I O N S ==( P R O T O T Y P E S )== 

    '==== T Y P E S ==(START)== 
    '==== T Y P E S ==( E N D )== 
End Class
End Namespace
