Imports System.Windows.Forms
Imports SYTEBEX.MyStr.mStrings
Namespace Files
''' <summary>
''' File helpers for wildcard lookup and Windows Forms file and folder dialogs. Every function
''' reports its exceptions through ExMsg with bShowMsg False, so failures stay silent and the caller
''' only sees Nothing.
''' </summary>
Friend Module mFiles
    '==== C O N S T A N T S ==(START)== 

    '==== C O N S T A N T S ==( E N D )== 

    '==== E N U M S ==(START)== 
    ''' <summary>Filter index of each kind of file dialog.</summary>
    Friend Enum BrowseFileTypes As Integer
        Cover = 1
    End Enum

    '==== E N U M S ==( E N D )== 

    '==== F U N C T I O N S ==( P R O T O T Y P E S )== 

    '==== (END) F U N C T I O N S ==( P R O T O T Y P E S )== 

    '==== T Y P E S ==(START)== 

    '==== T Y P E S ==( E N D )== 

    '==== V A R I A B L E S ==(START)== 

    '==== V A R I A B L E S ==( E N D )== 

    '==== F U N C T I O N S ==(START)== 
    ''' <summary>Возвращает название найденного по маске файла (без пути) или NULL если файл по маске не найден.</summary>
    ''' <param name="sFileMask">Маска имени файла</param>
    Friend Function FindFileByMask(ByRef sFileMask As String) As String
        Try
            Dim hFile As IntPtr ' файл
            Dim fd As New FindData ' Инфо о файле
            hFile = FindFileWrap.FindFirstFile(sFileMask, fd)
            ' A match is detected by fd receiving a file name; only then is the search handle
            ' closed before returning.
            If Len(fd.fileName) > 0 Then
                FindFileWrap.FindClose(hFile)
                ' Only the first match is returned, as a bare name without its folder, e.g. mask
                ' "C:\Music\*.mp3" gives "a.mp3".
                FindFileByMask = CutNulls(fd.fileName)
            Else
                FindFileByMask = Nothing
            End If
        Catch ex As Exception
            ' The error is not shown, so the caller gets Nothing exactly as when no file matches.
            ExMsg(ex, "FindFileByMask(""" & sFileMask & """)", False)
            FindFileByMask = Nothing
        End Try
    End Function

    ''' <summary>Show Browse-dialog for looking for file.</summary>
    ''' <param name="hOwner">Handle to parent window</param>
    ''' <param name="sTitle">Dialog Title</param>
    ''' <param name="sFilter">Filter, like "file descr("*.ext")|*.ext|Any files (*.*)|*.*"</param>
    ''' <param name="iFilterIndex">Default filter</param>
    ''' <param name="sFile">File name</param>
    ''' <param name="sDefExt">Default file extension</param>
    ''' <param name="sInitDir">Initial directory</param>
    ''' <param name="bSaveAs">SaveAsDialog if True, OpenDialog if False</param>
    Friend Function BrowseForFile(ByVal hOwner As System.Windows.Forms.IWin32Window, _
        ByRef sTitle As String, ByRef sFilter As String, ByVal iFilterIndex As Integer, _
        ByRef sFile As String, ByRef sDefExt As String, ByRef sInitDir As String, Optional ByVal bSaveAs As Boolean = False) As String
        ' Returns the full chosen path, or Nothing on cancel or error. The ByRef arguments are
        ' only read, never written back.
        Try
            If bSaveAs Then
                ' Сохранение файла
                With New SaveFileDialog
                    .Title = sTitle
                    .Filter = sFilter
                    ' FilterIndex is 1-based, so 1 selects the first description and pattern pair
                    ' in sFilter.
                    .FilterIndex = iFilterIndex
                    .FileName = sFile
                    .DefaultExt = sDefExt
                    ' A chosen shortcut returns the path of its target, not of the .lnk file.
                    .DereferenceLinks = True
                    .InitialDirectory = sInitDir
                    ' The file to save may not exist yet, but its folder must exist. Choosing an
                    ' existing file asks the user before overwriting it.
                    .CheckFileExists = False
                    .CheckPathExists = True
                    .CreatePrompt = False
                    .OverwritePrompt = True
                    ' When the user types a name without an extension, sDefExt is appended.
                    .AddExtension = True
                    ' Any result other than OK, including closing the dialog, returns Nothing.
                    If .ShowDialog(hOwner) = DialogResult.OK Then
                        BrowseForFile = .FileName
                    Else ' Cancel
                        BrowseForFile = Nothing
                    End If
                    .Dispose()
                End With
            Else
                ' Открытие файла
                With New OpenFileDialog
                    .Title = sTitle
                    .Filter = sFilter
                    .FilterIndex = iFilterIndex
                    .FileName = sFile
                    .DefaultExt = sDefExt
                    .DereferenceLinks = True
                    .InitialDirectory = sInitDir
                    ' An opened file must already exist, so a typed name that matches nothing
                    ' keeps the dialog open.
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .AddExtension = True
                    If .ShowDialog(hOwner) = DialogResult.OK Then
                        BrowseForFile = .FileName
                    Else ' Cancel
                        BrowseForFile = Nothing
                    End If
                    .Dispose()
                End With
            End If
        Catch ex As Exception
            ExMsg(ex, "BrowseForFile", False)
            BrowseForFile = Nothing
        End Try
    End Function

    ''' <summary>Show Browse-dialog for looking for file</summary>
    ''' <param name="hWnd">Handle to parent window</param>
    ''' <param name="sTitle">Диалога окна</param>
    ''' <param name="sFilter">Фильтр, вида "Файл подстройки(*.ptt)|*.ptt|All files (*.*)|*.*"</param>
    ''' <param name="iFilterIndex">Индекс используемого по умолчанию фильтра, обычно, 1</param>
    ''' <param name="sFile">Имя файла</param>
    ''' <param name="sDefExt">Расширение файла по умолчанию</param>
    ''' <param name="sInitDir">Директория, с которой начинается поиск</param>
    ''' <param name="bSaveAs">True: Сохранить в файл, False: Открыть уже существующий файл</param>
    Friend Function BrowseForFileHWnd(ByVal hWnd As Int32, _
    ByRef sTitle As String, ByRef sFilter As String, ByVal iFilterIndex As Integer, _
    ByRef sFile As String, ByRef sDefExt As String, ByRef sInitDir As String, Optional ByVal bSaveAs As Boolean = False) As String
        ' Same settings and results as BrowseForFile. The raw handle is wrapped in CWindowWrapper
        ' because ShowDialog takes an IWin32Window owner.
        Try
            If bSaveAs Then
                ' Сохранение файла
                Dim dlgSaveFile As New SaveFileDialog
                With dlgSaveFile
                    .Title = sTitle
                    .Filter = sFilter
                    .FilterIndex = iFilterIndex
                    .FileName = sFile
                    .DefaultExt = sDefExt
                    .DereferenceLinks = True
                    .InitialDirectory = sInitDir
                    .CheckFileExists = False
                    .CheckPathExists = True
                    .CreatePrompt = False
                    .OverwritePrompt = True
                    .AddExtension = True
                End With
                ' hWnd is an Int32 widened through IntPtr, so only handles that fit in 32 bits can
                ' be passed.
                If dlgSaveFile.ShowDialog(New Wrappers.CWindowWrapper(CType(hWnd, IntPtr))) = DialogResult.OK Then
                    BrowseForFileHWnd = dlgSaveFile.FileName
                Else ' Cancel
                    BrowseForFileHWnd = Nothing
                End If
                dlgSaveFile.Dispose()
            Else
                ' Открытие файла
                Dim dlgOpenFile As New OpenFileDialog
                With dlgOpenFile
                    .Title = sTitle
                    .Filter = sFilter
                    .FilterIndex = iFilterIndex
                    .FileName = sFile
                    .DefaultExt = sDefExt
                    .DereferenceLinks = True
                    .InitialDirectory = sInitDir
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .AddExtension = True
                End With
                If dlgOpenFile.ShowDialog(New Wrappers.CWindowWrapper(CType(hWnd, IntPtr))) = DialogResult.OK Then
                    BrowseForFileHWnd = dlgOpenFile.FileName
                Else ' Cancel
                    BrowseForFileHWnd = Nothing
                End If
                dlgOpenFile.Dispose()
            End If
        Catch ex As Exception
            ExMsg(ex, "BrowseForFileHWnd", False)
            BrowseForFileHWnd = Nothing
        End Try
    End Function

    ''' <summary>Show Browse-dialog for lookin' for folder.</summary>
    ''' <param name="hOwner">Parent window</param>
    ''' <param name="Description">Dialog Message</param>
    ''' <param name="StartFolder">Folder to start at or Nothing if none specified</param>
    Friend Function BrowseForFolder(ByVal hOwner As System.Windows.Forms.IWin32Window, ByRef Description As String, Optional ByRef StartFolder As String = Nothing) As String
        Try
            Using dlgFolder As New FolderBrowserDialog
                ' Dialog setup
                dlgFolder.SelectedPath = StartFolder
                ' With StartFolder Nothing no folder is preselected. The New Folder button lets the
                ' user create the target folder from the dialog.
                dlgFolder.ShowNewFolderButton = True
                dlgFolder.Description = Description
                ' Init the dialog before showing
                If dlgFolder.ShowDialog(hOwner) = DialogResult.OK Then
                    ' Returns the full path of the chosen folder; cancel or an error gives Nothing.
                    Return dlgFolder.SelectedPath ' Found
                Else ' If press Cancel button
                    Return Nothing
                End If
            End Using
        Catch ex As Exception
            ExMsg(ex, "BrowseForFolder", False)
            BrowseForFolder = Nothing
        End Try
    End Function

    ''' <summary>Show Browse-dialog for lookin' for folder.</summary>
    ''' <param name="hWnd">Parent window handle</param>
    ''' <param name="Description">Dialog Message</param>
    ''' <param name="StartFolder">Folder to start at or Nothing if none specified</param>
    Friend Function BrowseForFolderHWnd(ByVal hWnd As Int32, ByRef Description As String, Optional ByRef StartFolder As String = Nothing) As String
        ' Same as BrowseForFolder, but takes a raw window handle and wraps it for ShowDialog.
        Try
            With New FolderBrowserDialog
                ' Dialog setup
                .SelectedPath = StartFolder
                .ShowNewFolderButton = True
                .Description = Description
                ' Init the dialog before showing
                If .ShowDialog(New Wrappers.CWindowWrapper(CType(hWnd, IntPtr))) = DialogResult.OK Then
                    BrowseForFolderHWnd = .SelectedPath ' Found
                Else ' If press Cancel button
                    BrowseForFolderHWnd = Nothing
                End If
                .Dispose()
            End With
        Catch ex As Exception
            ExMsg(ex, "BrowseForFolderHWnd", False)
            BrowseForFolderHWnd = Nothing
        End Try
    End Function
    '==== (END) F U N C T I O N S ==(START)== 
End Module 'mFiles
End Namespace 'SYTEBEX.Files
