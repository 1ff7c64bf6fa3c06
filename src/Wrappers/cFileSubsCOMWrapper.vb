' Exposes a file search and file and folder browse dialogs to COM clients by forwarding each call
' to mFiles. The caller's window handle arrives as an Integer and is passed through unchanged.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports SYTEBEX.Files

Namespace Wrappers
<ComClass(cFileSubsCOMWrapper.ClassId, cFileSubsCOMWrapper.InterfaceId, cFileSubsCOMWrapper.EventsId)> _
Public Class cFileSubsCOMWrapper

#Region "COM GUIDs"
' These GUIDs provide the COM identity for this class 
' and its COM interfaces. If you change them, existing 
' clients will no longer be able to access the class.
    Public Const ClassId As String = "9acd2230-3561-4d92-8713-2ab3405ae46d"
    Public Const InterfaceId As String = "d2f7f8f2-0e22-4d21-8c73-4dc04317e335"
    Public Const EventsId As String = "e68253ae-444d-4f6f-a0f8-766d5f8ca0d6"
#End Region

    Public Function FindFileByMask(ByRef FileMask As String) As String
        Return mFiles.FindFileByMask(FileMask)
    End Function

    ''' <summary>
    ''' BrowseForFile catches any exception from the dialog call and returns Nothing, so COM callers
    ''' get a null string instead of an error; the other two methods let exceptions propagate.
    ''' </summary>
    Public Function BrowseForFile(ByVal hWnd As Integer, ByRef DlgTitle As String, ByRef Filter As String, ByVal FilterIndex As Integer, ByRef BaseFile As String, ByRef DefExt As String, ByRef InitDir As String, Optional ByVal SaveAs As Boolean = False) As String
        Try
            Return mFiles.BrowseForFileHWnd(hWnd, DlgTitle, Filter, FilterIndex, BaseFile, DefExt, InitDir, SaveAs)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' StartFolder defaults to Nothing when the COM caller omits it and is passed along unchanged.
    ''' </summary>
    Public Function BrowseForFolder(ByVal hWnd As Integer, ByRef Description As String, Optional ByRef StartFolder As String = Nothing) As String
        BrowseForFolder = mFiles.BrowseForFolderHWnd(hWnd, Description, StartFolder)
    End Function

End Class
End Namespace
