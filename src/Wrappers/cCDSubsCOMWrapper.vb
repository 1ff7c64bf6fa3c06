Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports SYTEBEX.CD

Namespace Wrappers
<ComClass(cCDSubsCOMWrapper.ClassId, cCDSubsCOMWrapper.InterfaceId, cCDSubsCOMWrapper.EventsId)> _
Public Class cCDSubsCOMWrapper

#Region "COM GUIDs"
' These GUIDs provide the COM identity for this class 
' and its COM interfaces. If you change them, existing 
' clients will no longer be able to access the class.
    Public Const ClassId As String = "e239deb0-1aea-46ae-b33b-b22dc360c1b7"
    Public Const InterfaceId As String = "a749cb32-f601-46fd-893f-18a0463b50b2"
    Public Const EventsId As String = "0c6e2fd3-1a9a-4129-810c-bcfcee133e8c"
#End Region

    Public Function GetCDDrives() As String
        Return mCD.GetCDDrives()
    End Function

    Public Function GetCDMediaIDfromTOC(ByVal MediaTOC As String) As String
        Return mCD.GetCDMediaIDfromTOC(MediaTOC)
    End Function

    Public Function GetCDMediaIDByDriveLetter(ByVal DriveLetter As String) As String
        Return mCD.GetCDMediaIDByDriveLetter(DriveLetter)
    End Function

    Public Function GetCDAlbumLength(ByVal MediaTOC As String) As Integer
        Return mCD.GetCDAlbumLength(MediaTOC)
    End Function

    Public Function GetCDTrackLength(ByVal MediaTOC As String) As String
        Return mCD.GetCDTrackLength(MediaTOC)
    End Function

    Public Function GetCDDBServerList(ByRef CDDBServer As String) As String()
        Return mCD.GetCDDBServerList(CDDBServer)
    End Function

    Public Function GetCDInfoByToc(ByRef MediaTOC As String, ByRef CDDBServer As String, ByVal UseFirstMatch As Boolean, ByVal hWnd As Integer) As CCDDBAlbumInfo
        Return mCD.GetCDInfoByToc(MediaTOC, CDDBServer, UseFirstMatch, hWnd)
    End Function

    Public Function IsCUEFile(ByRef File As String) As Boolean
        Return mCD.IsCUEFile(File)
    End Function

    ''' <summary>
    ''' Opens the CUE editor on the sheet and returns when it closes. The result is the editor's OK:
    ''' whether the sheet could be read. A sheet the editor cannot take is not shown.
    ''' </summary>
    Public Function EditCUE(ByRef File As String, Optional ByVal LockEdits As Boolean = False) As Boolean
        Using frm As New frmCUEEditor(File, LockEdits)
            If frm.OK Then frm.ShowDialog()
            Return frm.OK
        End Using
    End Function

End Class
End Namespace
