Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports SYTEBEX.AlbumArt

Namespace Wrappers
''' <summary>
''' The album-art window and the audio settings for the host. The window is created with this
''' object and its events are raised again as this object's events.
''' </summary>
<ComClass(cAudioSubsCOMWrapper.ClassId, cAudioSubsCOMWrapper.InterfaceId, cAudioSubsCOMWrapper.EventsId)> _
Public Class cAudioSubsCOMWrapper

#Region "COM GUIDs"
' These GUIDs provide the COM identity for this class 
' and its COM interfaces. If you change them, existing 
' clients will no longer be able to access the class.
    Public Const ClassId As String = "818da84b-6641-4481-bc76-c4d25fde585c"
    Public Const InterfaceId As String = "53c53e68-bb87-4c50-a366-ecc8e6f77ab9"
    Public Const EventsId As String = "8aac4668-87d2-46bb-9d70-db2aad1cf773"
#End Region

    Public Event FileInfoNeeded(ByRef File As String)
    Public Event OnHide()
    Public Event EmbeddedCoverSaved(ByRef CoverFile As String)

    Private WithEvents m_AlbumArt As New frmAlbumArt

    Public Sub ShowAlbumArtWindow()
        m_AlbumArt.Show()
    End Sub

    Public Sub HideAlbumArtWindow()
        m_AlbumArt.Hide()
    End Sub

    Public Sub ShowAlbumArt(ByRef Path As String)
        m_AlbumArt.ShowAlbumArt(Path)
    End Sub

    Public Sub ShowEmbeddedAlbumArt(ByVal MimeID As Integer, ByRef Buffer As String, ByRef CurrentFolder As String)
        m_AlbumArt.ShowEmbeddedAlbumArt(MimeID, Buffer, CurrentFolder)
    End Sub

    Public Sub ShowExternalAlbumArt(ByRef File As String, ByRef Artist As String, ByRef Album As String, ByRef Year As String)
        m_AlbumArt.ShowExternalAlbumArt(File, Artist, Album, Year)
    End Sub

    Public Sub ClearArt()
        m_AlbumArt.ClearArt()
    End Sub

    Public Sub ReloadCaptionsAndColors()
        m_AlbumArt.ReloadCaptionsAndColors()
    End Sub

    Public ReadOnly Property LAMEVersion() As String
        Get
            Return mPublic.prms.LAMEVersion
        End Get
    End Property

    Private Sub m_AlbumArt_FileInfoNeeded(ByRef sFile As String) Handles m_AlbumArt.FileInfoNeeded
        RaiseEvent FileInfoNeeded(sFile)
    End Sub

    Private Sub m_AlbumArt_OnHide() Handles m_AlbumArt.OnHide
        RaiseEvent OnHide()
    End Sub

    Private Sub m_AlbumArt_EmbeddedCoverSaved(ByRef sCoverFile As String) Handles m_AlbumArt.EmbeddedCoverSaved
        RaiseEvent EmbeddedCoverSaved(sCoverFile)
    End Sub

End Class
End Namespace
