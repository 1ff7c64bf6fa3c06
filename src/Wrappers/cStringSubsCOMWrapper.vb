' Forwards each call straight to the mStrings module and returns its result. It adds no checks or
' error handling, so exceptions from mStrings reach the COM caller. Most parameters are ByRef,
' which the interop layer exposes to COM as by-reference string parameters.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports SYTEBEX.MyStr

Namespace Wrappers
<ComClass(cStringSubsCOMWrapper.ClassId, cStringSubsCOMWrapper.InterfaceId, cStringSubsCOMWrapper.EventsId)> _
Public Class cStringSubsCOMWrapper

#Region "COM GUIDs"
' These GUIDs provide the COM identity for this class 
' and its COM interfaces. If you change them, existing 
' clients will no longer be able to access the class.
    Public Const ClassId As String = "b1e7c612-36d5-46ed-bf81-9a20dbf88e2d"
    Public Const InterfaceId As String = "e18e8663-bd93-4ac5-b416-e10a00e57617"
    Public Const EventsId As String = "d8fdce99-3b3e-472a-a118-98dcd65b464f"
#End Region

    Public Function UTF8Decode(ByRef strSource As String) As String
        Return mStrings.UTF8Decode(strSource)
    End Function

    Public Function UTF8Encode(ByRef strSource As String) As String
        Return mStrings.UTF8Encode(strSource)
    End Function

    Public Function UTF16Decode(ByRef strSource As String) As String
        Return mStrings.UTF16Decode(strSource)
    End Function

    Public Function UTF16Encode(ByRef strSource As String) As String
        Return mStrings.UTF16Encode(strSource)
    End Function

    ''' <summary>
    ''' The method is exposed as MD5Hash but forwards to mStrings.GetMD5Hash, so its COM name
    ''' differs from the module's name.
    ''' </summary>
    Public Function MD5Hash(ByRef strSource As String) As String
        Return mStrings.GetMD5Hash(strSource)
    End Function

    ''' <summary>
    ''' bRemoveSlash defaults to True when omitted, for both Str2FileName and Str2WebFileName.
    ''' </summary>
    Public Function Str2FileName(ByRef Source As String, Optional ByVal bRemoveSlash As Boolean = True) As String
        Return mStrings.Str2FileName(Source, bRemoveSlash)
    End Function

    Public Function Str2WebFileName(ByRef Source As String, Optional ByVal bRemoveSlash As Boolean = True) As String
        Return mStrings.Str2WebFileName(Source, bRemoveSlash)
    End Function

    Public Function DoTranslite(ByRef Source As String) As String
        Return mStrings.DoTranslite(Source)
    End Function

    Public Function DoReverseTranslite(ByRef Source As String) As String
        Return mStrings.DoReverseTranslite(Source)
    End Function

    ''' <summary>
    ''' MCase is the only method here that takes its string ByVal, so the caller's variable is never
    ''' handed to mStrings by reference.
    ''' </summary>
    Public Function MCase(ByVal StrToConvert As String) As String
        Return mStrings.MCase(StrToConvert)
    End Function

    ''' <summary>
    ''' sTitle and sMix are passed ByRef through to mStrings, so anything written into them reaches
    ''' the COM caller along with the Boolean result.
    ''' </summary>
    Public Function SplitTitleMix(ByRef sSource As String, ByRef sTitle As String, ByRef sMix As String) As Boolean
        Return mStrings.SplitTitleMix(sSource, sTitle, sMix)
    End Function
End Class
End Namespace
