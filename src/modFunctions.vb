''' <summary>
''' Collects file paths under a directory, either from that directory alone or from it and every
''' folder beneath it. GetFolders walks the folder tree recursively. Each GetFiles overload takes
''' that folder list, gathers the root matches and then each listed folder's matches into an
''' ArrayList, and copies them into a String array. Paths come back root first, then in the order
''' GetFolders lists the folders. Any exception from the Directory calls, such as a missing folder
''' or denied access, propagates to the caller.
''' </summary>
Module modFunctions

    'USED TO RETURN ONLY FILES IN ROOT FOLDER, UNLESS SUBFOLDER IS SUPPLIED
    Public Function GetFiles(ByVal directoryName As String, ByVal includeSubfolders As Boolean) As String()
        ' With includeSubfolders True, this list already covers every level, not only the
        ' immediate subfolders.
        Dim subFolders As String() = GetFolders(directoryName, includeSubfolders)
        Dim returnFiles() As String = System.IO.Directory.GetFiles(directoryName)
        Dim fileList As ArrayList
        Dim currentDirectory As String()
        Dim i As Integer
        If subFolders Is Nothing AndAlso returnFiles Is Nothing Then
            Return Nothing
        ElseIf returnFiles IsNot Nothing AndAlso includeSubfolders = False Then
            Return returnFiles
        Else
            fileList = New ArrayList()
            If returnFiles IsNot Nothing Then fileList.AddRange(returnFiles)
            ' Each folder in the list is read exactly once; because the list already holds all
            ' levels, no further recursion happens here.
            For i = 0 To subFolders.Length - 1
                currentDirectory = System.IO.Directory.GetFiles(subFolders(i))
                If currentDirectory IsNot Nothing Then
                    fileList.AddRange(currentDirectory)
                End If
            Next
            ' An empty list gives New String(-1) {}, an empty array, so finding no files returns
            ' an empty array rather than Nothing.
            returnFiles = New String(fileList.Count - 1) {}
            fileList.CopyTo(returnFiles)
            Return returnFiles
        End If
    End Function

    ''' <summary>
    ''' Same as the overload above, with searchPattern applied at the root and in every folder.
    ''' </summary>
    Public Function GetFiles(ByVal directoryName As String, ByVal includeSubfolders As Boolean, ByVal searchPattern As String) As String()
        Dim subFolders As String() = GetFolders(directoryName, includeSubfolders)
        Dim returnFiles() As String = System.IO.Directory.GetFiles(directoryName, searchPattern)
        Dim fileList As ArrayList
        Dim currentDirectory As String()
        Dim i As Integer
        If subFolders Is Nothing AndAlso returnFiles Is Nothing Then
            Return Nothing
        ElseIf returnFiles IsNot Nothing AndAlso includeSubfolders = False Then
            Return returnFiles
        Else
            fileList = New ArrayList()
            If returnFiles IsNot Nothing Then fileList.AddRange(returnFiles)
            For i = 0 To subFolders.Length - 1
                currentDirectory = System.IO.Directory.GetFiles(subFolders(i), searchPattern)
                If currentDirectory IsNot Nothing Then
                    fileList.AddRange(currentDirectory)
                End If
            Next
            returnFiles = New String(fileList.Count - 1) {}
            fileList.CopyTo(returnFiles)
            Return returnFiles
        End If
    End Function

    ''' <summary>
    ''' Runs every pattern against the root and then against each folder, so results are grouped by
    ''' folder and then by pattern order. A file matching two patterns is listed twice.
    ''' </summary>
    Public Function GetFiles(ByVal directoryName As String, ByVal includeSubfolders As Boolean, ByVal searchPatterns As String()) As String()
        Dim fileList As New ArrayList
        Dim i As Integer
        Dim returnFiles(), tFiles(), subFolders() As String
        For i = 0 To searchPatterns.Length - 1
            tFiles = System.IO.Directory.GetFiles(directoryName, searchPatterns(i))
            If tFiles IsNot Nothing Then fileList.AddRange(tFiles)
        Next
        ' Root matches, even none, are returned alone when subfolders are not wanted.
        If includeSubfolders = False Then
            returnFiles = New String(fileList.Count - 1) {}
            fileList.CopyTo(returnFiles)
            Return returnFiles
        End If
        subFolders = modFunctions.GetFolders(directoryName, includeSubfolders)
        If subFolders Is Nothing AndAlso fileList.Count = 0 Then
            returnFiles = Nothing
        Else
            Dim j As Integer
            For i = 0 To subFolders.Length - 1
                For j = 0 To searchPatterns.Length - 1
                    tFiles = System.IO.Directory.GetFiles(subFolders(i), searchPatterns(j))
                    If tFiles IsNot Nothing Then fileList.AddRange(tFiles)
                Next
            Next
            returnFiles = New String(fileList.Count - 1) {}
            fileList.CopyTo(returnFiles)
        End If
        Return returnFiles
    End Function

    'USED TO RETURN ALL FOLDERS FROM ROOT DIRECTORY
    Public Function GetFolders(ByVal directoryName As String, ByVal includeSubfolders As Boolean) As String()
        ' Returns the immediate subdirectories, or with includeSubfolders every descendant. All
        ' direct children come first, followed by each child's own full list in turn, so a root
        ' holding A and C, where A holds B, gives A, C, then A\B.
        Dim subDivisions As String() = System.IO.Directory.GetDirectories(directoryName)
        If subDivisions Is Nothing Then
            Return Nothing
            'if not subfolders flag, bail early
        ElseIf includeSubfolders = False Then
            Return subDivisions
        End If
        Dim subFolders As New ArrayList
        subFolders.AddRange(subDivisions)
        Dim i As Integer
        Dim subSubDivisions() As String
        For i = 0 To subDivisions.Length - 1
            ' Recursion stops at folders without subdirectories, because GetDirectories returns an
            ' empty array for them and the loop does not run.
            subSubDivisions = GetFolders(subDivisions(i), includeSubfolders)
            If subSubDivisions IsNot Nothing Then
                subFolders.AddRange(subSubDivisions)
            End If
        Next
        subDivisions = New String(subFolders.Count - 1) {}
        subFolders.CopyTo(subDivisions)
        Return subDivisions
    End Function

End Module
