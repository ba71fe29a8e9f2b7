Public Class BackgroundGenerator

    Private t As Threading.Thread
    Private maxcachesize As Integer = 150
    Private stopping As Boolean


    Public Sub New(ByVal filename As String, ByVal img As Drawing.Bitmap)
        OutFilename = filename
        Desk = img
    End Sub

    Public Sub StartRunning()
        IsRunning = True
        t = New Threading.Thread(AddressOf RunThread)
        ' A run that the closed window stopped does not keep the process alive.
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>
    ''' The run ends at its next picture. An aborted thread would leave GDI+ objects half freed
    ''' under Mono.
    ''' </summary>
    Public Sub StopRunning()
        stopping = True
    End Sub

    ''' <summary>
    ''' A window that has closed during the run can no longer be invoked, and the run just ends.
    ''' </summary>
    Private Sub RunThread()
        Try
            StartThread()
        Catch ex As InvalidOperationException
        End Try
    End Sub

    Private Sub StartThread()
        ' No background could be made, its tile or photo being gone: there is nothing to draw on.
        If Desk Is Nothing Then
            IsRunning = False
            Exit Sub
        End If

        Dim g As Drawing.Graphics = Graphics.FromImage(Desk)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        Dim h As Integer = Settings.ArtworkSize

        ' get files; a picture folder that is gone gives none, so the background stands alone.
        Dim files() As String = {}
        If IO.Directory.Exists(Settings.PhotoPath) Then files = GetFiles(Settings.PhotoPath, Settings.IncludeSubfolders, "*.jpg")
        Dim listoffiles As New ArrayList
        listoffiles.AddRange(files)

        Dim count As Integer = Settings.PictureCount

        If imgHT Is Nothing Then
            imgHT = New Hashtable(count)
        End If

        Dim i As Integer
        For i = 0 To Settings.PictureCount - 1
            If stopping Then Exit For
            If Not MainForm Is Nothing Then
                ' The window is changed on its own thread, which this one waits for.
                MainForm.Invoke(New MethodInvoker(Sub()
                With MainForm
                    ' For example, i = 5 with count = 20 shows 25. The bar never reaches 100
                    ' inside the loop and is reset to 0 afterwards.
                    .pb.Value = CInt(i / count * 100)
                    .pb.Refresh()
                    .lblStatus.Text = "Generating background...picture " & i + 1 & " of " & Settings.PictureCount
                    .lblStatus.Refresh()
                    .pb2.Value = CInt(i / Settings.PictureCount * 100)
                    .pb2.Refresh()
                End With
                End Sub))
            End If

            ' Each photo is used at most once, so the loop ends early when the folder has fewer
            ' photos than the picture count.
            If listoffiles.Count = 0 Then Exit For
            Dim index As Integer = RAND.Next(0, listoffiles.Count)
            Try

                Dim img As Drawing.Bitmap
                ' When the target size exceeds 195 pixels (150 × 1.3), the photo is scaled
                ' straight to that size and not cached. Smaller targets reuse a 150-pixel cached
                ' copy, which is then stretched to size.
                If h > maxcachesize * 1.3 Then
                    img = GetScaledImage(listoffiles.Item(index), h)
                Else
                    If imgHT.Contains(listoffiles.Item(index)) = True Then
                        img = imgHT.Item(listoffiles.Item(index))

                    Else
                        img = GetScaledImage(listoffiles.Item(index), maxcachesize)
                        ' The table keeps its own clone, so the cache holds a separate copy from
                        ' the bitmap drawn here.
                        imgHT.Add(listoffiles.Item(index), img.Clone)
                    End If

                End If
                ' The longer side becomes h. For example, 300×200 gives ar 1.5, so with h = 200
                ' the picture is drawn at 200×133.
                Dim ar As Single = img.Width / img.Height
                Dim n_width As Integer
                Dim n_height As Integer
                If ar > 1 Then
                    n_width = h
                    n_height = CInt(h / ar)
                ElseIf ar = 1 Then
                    n_width = h
                    n_height = h
                Else
                    n_width = CInt(h * ar)
                    n_height = h
                End If

                Dim state As Drawing2D.GraphicsState = g.Save()
                Dim mtx As New Drawing2D.Matrix()
                ' With Append order the rotation is applied first and the translation second. The
                ' picture, centred on the origin, is turned by its tilt about its centre and then
                ' moved to its location.
                mtx.Rotate(PictureLocations(i).Tilt, Drawing2D.MatrixOrder.Append)
                mtx.Translate(PictureLocations(i).X + n_width / 2, PictureLocations(i).Y + n_height / 2, Drawing2D.MatrixOrder.Append)
                g.Transform = mtx
                Try
                    DrawImageTransparent(g, img, New Drawing.Rectangle(-n_width \ 2, -n_height \ 2, n_width, n_height), Settings.PictureOpacity)
                Catch ex As Exception

                End Try


                g.Restore(state)
                ' A picture scaled here for this run alone is not kept.
                If h > maxcachesize * 1.3 Then img.Dispose()

                ' A file is removed only after it is placed without an exception. A file that
                ' fails stays in the list and can be picked again.
                listoffiles.RemoveAt(index)


            Catch ex As Exception
                'something went wrong
            End Try
            If Not MainForm Is Nothing Then
                MainForm.Invoke(New MethodInvoker(Sub()
                MainForm.BackgroundImage = Desk
                MainForm.Refresh()
                End Sub))
            End If
        Next
        ' A stopped run leaves the window, the files and the wallpaper as they are.
        If stopping Then
            g.Dispose()
            IsRunning = False
            Exit Sub
        End If

        If Not MainForm Is Nothing Then
            MainForm.Invoke(New MethodInvoker(Sub()
            With MainForm
                .pb.Value = 0
                .pb.Refresh()
                .pb2.Value = 0
                .pb2.Refresh()
                .BackgroundImage = Desk
                .Refresh()
                .lblStatus.Text = ""
                .lblStatus.Refresh()
                .btnGenerate.Text = "Generate"
                .btnGenerate.Refresh()
                .btnGenerate2.Text = "Generate"
                .btnGenerate2.Refresh()
            End With
            End Sub))
        End If
        g.Dispose()
        ' save the file
        If Not IO.Directory.Exists(UserFolder) Then
            IO.Directory.CreateDirectory(UserFolder)
        End If

        Desk.Save(OutFilename, Drawing.Imaging.ImageFormat.Bmp)
        ' The JPEG name is made by replacing ".bmp", which is case-sensitive. If OutFilename lacks
        ' ".bmp", this save overwrites the bitmap file.
        Desk.Save(Replace(OutFilename, ".bmp", ".jpg"), Drawing.Imaging.ImageFormat.Jpeg)
        'Set the wallpaper to the output
        Desktop.SetWallpaper(OutFilename)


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
    Public Property OutFilename() As String
        Get
            Return _OutFilename
        End Get
        Set(ByVal Value As String)
            _OutFilename = Value
        End Set
    End Property
    Public Property Desk() As Drawing.Bitmap
        Get
            Return _Desk
        End Get
        Set(ByVal Value As Drawing.Bitmap)
            _Desk = Value
        End Set
    End Property

    Private _IsRunning As Boolean
    Private _OutFilename As String
    Private _Desk As Drawing.Bitmap
End Class
