''' <summary>
''' Shows the open and save file dialogs with a filter built from a list of extensions.
''' </summary>
Module mFileUtil
    ''' <summary>
    ''' Returns the chosen file, or "" on Cancel. sExtensions is comma-separated, such as
    ''' "txt,dat"; the filter lists them together, then all files.
    ''' </summary>
    Public Function GetOpenFileName(ByVal sTitle As String, ByVal sExtensions As String, ByVal dlg As OpenFileDialog, ByVal sInitialDir As String, ByVal sFileName As String) As String
        Return ShowFileDialog(sTitle, sExtensions, dlg, sInitialDir, sFileName)
    End Function

    ''' <summary>
    ''' As GetOpenFileName; a name typed without an extension gets the first one.
    ''' </summary>
    Public Function GetSaveFileName(ByVal sTitle As String, ByVal sExtensions As String, ByVal dlg As SaveFileDialog, ByVal sInitialDir As String, ByVal sFileName As String) As String
        Return ShowFileDialog(sTitle, sExtensions, dlg, sInitialDir, sFileName)
    End Function

    Private Function ShowFileDialog(ByVal sTitle As String, ByVal sExtensions As String, ByVal dlg As FileDialog, ByVal sInitialDir As String, ByVal sFileName As String) As String
        Dim sPatterns As String = "*." & Join(Split(sExtensions, ","), ";*.")
        With dlg
            .Title = sTitle
            .Filter = sExtensions & " files (" & sPatterns & ")|" & sPatterns & "|All files (*.*)|*.*"
            .FilterIndex = 1
            .DefaultExt = Split(sExtensions, ",")(0)
            .InitialDirectory = sInitialDir
            .FileName = sFileName
            If .ShowDialog() = DialogResult.OK Then Return .FileName
        End With
        Return ""
    End Function
End Module
