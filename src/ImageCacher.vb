''' <summary>
''' Fills imgHT with the 150-pixel copies of the photos in the picture folder on its own thread, so
''' that BackgroundGenerator finds them cached.
''' </summary>
Public Class ImageCacher

    Private t As Threading.Thread
    Private maxcachesize As Integer = 150
    Private stopping As Boolean

    Public Sub StartRunning()
        IsRunning = True
        t = New Threading.Thread(AddressOf StartThread)
        t.Start()
    End Sub

    ''' <summary>
    ''' Returns once the photo being scaled is done. An aborted thread would leave GDI+ objects half
    ''' freed under Mono.
    ''' </summary>
    Public Sub StopRunning()
        stopping = True
        t.Join()
    End Sub

    Private Sub StartThread()
        Try
            Dim files() As String = GetFiles(Settings.PhotoPath, Settings.IncludeSubfolders, "*.jpg")
            If imgHT Is Nothing Then
                imgHT = New Hashtable(files.Length)
            End If
            For Each file As String In files
                If FormIsClosing OrElse stopping Then Exit For
                If Not imgHT.Contains(file) Then
                    imgHT.Add(file, GetScaledImage(file, maxcachesize))
                End If
            Next
        Catch ex As Exception
            'the picture folder is missing or can't be read.
        End Try
        IsRunning = False
    End Sub

    Public Property IsRunning() As Boolean
        Get
            Return _IsRunning
        End Get
        Set(ByVal Value As Boolean)
            _IsRunning = Value
        End Set
    End Property

    Private _IsRunning As Boolean
End Class
