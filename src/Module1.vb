' Builds the desktop image and coordinates the program's two start modes. Main either runs the
' interactive form or, when the command line contains /quiet, loads or randomises settings,
' renders a background with CreateBackground, scatters positions with GetScatteredLocations and
' waits for a BackgroundGenerator to finish. Module-level fields carry the shared state between
' these steps. Settings must be assigned before any drawing routine reads it, and PictureLocations
' must be filled before the scattered drawing indexes into it. A separate timer process is killed,
' then relaunched with arguments that point it at this executable in quiet random mode.
Imports Photo_Stacker.SettingsInfo
Imports System.Drawing.Imaging
Imports Photo_Stacker.ImageTools

Module Module1
    ''' <summary>
    ''' Folder of the running assembly, kept with a trailing separator so file names can be appended
    ''' directly, as StartTimer and the tile lookup do.
    ''' </summary>
    Friend appLocation As String = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location) & System.IO.Path.DirectorySeparatorChar

    Public Settings As SettingsInfo
    Public Desktop As New DesktopInfo
    Friend MainForm As Form1


    Friend imgHT As Hashtable
    ''' <summary>
    ''' Background caching worker; StartImageCacher and Main stop any running instance before
    ''' dropping the reference.
    ''' </summary>
    Friend cache As ImageCacher
    ''' <summary>
    ''' Worker that renders the scattered desktop in quiet mode; Main polls its IsRunning flag to
    ''' know when to exit.
    ''' </summary>
    Friend backgen As BackgroundGenerator

    ''' <summary>
    ''' Where each picture is placed, and its tilt in degrees.
    ''' </summary>
    Friend PictureLocations() As Location
    ''' <summary>
    ''' Top-left corner of a picture before rotation, in screen pixels, with Tilt in degrees; the
    ''' scattered drawing turns each picture about its own centre.
    ''' </summary>
    Structure Location
        Public X As Integer
        Public Y As Integer
        Public Tilt As Integer
    End Structure

    Friend FormIsClosing As Boolean = False

    ''' <summary>
    ''' Per-user data folder under the roaming application data directory, ending in a separator;
    ''' the output image and the settings file both live here.
    ''' </summary>
    Friend UserFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & System.IO.Path.DirectorySeparatorChar & "Dordebex" & System.IO.Path.DirectorySeparatorChar & "Photo Stacker" & System.IO.Path.DirectorySeparatorChar

    ''' <summary>
    ''' Rendered desktop bitmap; DrawImagesTiled also writes a JPEG beside it by swapping the .bmp
    ''' extension.
    ''' </summary>
    Friend OutPutFile As String = UserFolder & "desktop.bmp"

    Friend settingsFile As String = UserFolder & "settings.xml"

    ''' <summary>
    ''' One shared generator, so every random pick in both files draws from the same sequence.
    ''' </summary>
    Friend RAND As New Random()
    ''' <summary>
    ''' Tick count at the previous clockit call; zero means timing has not started yet.
    ''' </summary>
    Private lastClockTicks As Double
    ''' <summary>
    ''' Chooses the run mode from the raw command line: empty text starts the interactive form, any
    ''' text containing /quiet renders without a window, and any other text falls through with
    ''' nothing done.
    ''' </summary>
    Sub Main()
        Randomize()
        Dim args As String = "" 'for command line to start.
        Try
            args = Command()
        Catch ex As Exception
            'no args? fine. do it the standard way.
            args = ""
        End Try
        ' Interactive mode stops the timer process first, so it cannot launch a quiet run while
        ' the user is editing settings.
        If args = "" Then
            StopTimer()
            Settings = DeserializeSettings(settingsFile)
            ' The startup dialog appears only while the loaded settings carry the first-run flag,
            ' which freshly generated defaults set to True.
            If Settings.FirstTimeStartup Then
                Dim frmstart As New frmStartup
                frmstart.ShowDialog()
                Settings.FirstTimeStartup = False
            End If
            MainForm = New Form1()
            ' ShowDialog blocks until the form closes, so the cleanup below runs only after the
            ' user is finished.
            MainForm.ShowDialog()

            ' Workers are stopped before their references are dropped, so no thread keeps drawing
            ' after the form is gone.
            If Not cache Is Nothing Then
                If cache.IsRunning Then cache.StopRunning()
                cache = Nothing
            End If

            If Not backgen Is Nothing Then
                If backgen.IsRunning Then backgen.StopRunning()
                backgen = Nothing
            End If

        ElseIf InStr(args, "/quiet") > 0 Then
            ' With /random, throwaway settings are built instead of reading the saved file.
            If InStr(args, "/random") <> 0 Then
                Settings = GenerateRandomSettings()
            Else
                Settings = DeserializeSettings(settingsFile)
            End If
            ' The background is rendered before the locations are picked; both read Settings, so
            ' it must already be assigned at this point.
            Dim newdesk As Image = CreateBackground()
            PictureLocations = GetScatteredLocations()
            ' Only the Scattered layout starts a generator; for Tiled, quiet mode ends here
            ' without producing an image.
            Select Case Settings.Layout
                Case LayoutStyle.Scattered
                    backgen = New BackgroundGenerator(OutPutFile, newdesk)
                    backgen.StartRunning()
                    ' Polls once a second until the generator reports it has stopped, which keeps
                    ' the process alive while the worker runs.
                    Do
                        Threading.Thread.Sleep(1000)
                    Loop Until Not backgen.IsRunning
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Kills every process with the timer's name, so several stray copies are all ended.
    ''' </summary>
    Sub StopTimer()
        Dim procs() As Process = Process.GetProcesses
        For x As Integer = 0 To procs.Length - 1
            If procs(x).ProcessName = "phototimer" Then procs(x).Kill()
        Next
    End Sub
    ''' <summary>
    ''' Restarts the timer: any running copy is killed first, then a new one is launched with this
    ''' executable's path and the /quiet /random arguments that Main's quiet branch recognises.
    ''' </summary>
    Sub StartTimer()
        StopTimer()
        Dim timerhour As Integer = 0
        Dim timerminute As Integer = 0
        Dim whichminute As Integer = 1

        ' With the values above, the argument string ends in "-d 0 -h 0 -m 1".
        Dim args As String = " -p " & appLocation & "Photo Stacker.exe -a " & "/quiet /random -d " & timerhour & " -h " & timerminute & " -m " & whichminute
        System.Diagnostics.Process.Start(appLocation & "phototimer.exe", args)
    End Sub
    ''' <summary>
    ''' Replaces any existing cacher, so only one instance runs at a time.
    ''' </summary>
    Sub StartImageCacher()
        If Not cache Is Nothing Then
            If cache.IsRunning Then cache.StopRunning()
            cache = Nothing
        End If
        cache = New ImageCacher()
        cache.StartRunning()
    End Sub
    ''' <summary>
    ''' Returns a screen-sized 24-bit bitmap painted according to Settings.Background, or Nothing if
    ''' any step throws, for example when the tile or photo file is missing.
    ''' </summary>
    Public Function CreateBackground() As Image
        Try
            ' Restarts the stopwatch held in lastClockTicks, so later clockit calls measure from
            ' here.
            clockit()
            Dim desk As Bitmap
            Dim dn As Graphics
            Dim scrsz As Rectangle = Screen.PrimaryScreen.Bounds
            Dim sz As Size = scrsz.Size
            ' Sized to the primary screen's bounds, for example 1920x1080, the same area that
            ' GetScatteredLocations places pictures in.
            desk = New Bitmap(sz.Width, sz.Height, PixelFormat.Format24bppRgb)
            dn = Graphics.FromImage(desk)
            dn.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
            dn.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

            'add the background color or tile onto it.
            Select Case Settings.Background
                Case SettingsInfo.BackgroundType.Color '0 = solid, 1 = tiled, 2 = single image.
                    ' Only the stored R, G and B values are used, so the solid colour is always
                    ' fully opaque.
                    Dim br As New SolidBrush(System.Drawing.Color.FromArgb(Settings.BackgroundColor.R, Settings.BackgroundColor.G, Settings.BackgroundColor.B))
                    dn.FillRectangle(br, New Rectangle(0, 0, desk.Width, desk.Height))
                    br.Dispose()
                Case SettingsInfo.BackgroundType.Tile '1 for tile
                    Dim tile As Image
                    tile = Image.FromFile(Settings.BackgroundTile) 'load the thing
                    ' Tiles from the top-left corner in steps of the tile size, up to and
                    ' including the screen edge; a 1920-pixel width and a 256-pixel tile give
                    ' columns at 0, 256 and so on up to 1792, and the last column is clipped.
                    For hh As Integer = 0 To sz.Height Step tile.Height
                        For wh As Integer = 0 To sz.Width Step tile.Width
                            dn.DrawImage(tile, wh, hh, tile.Width, tile.Height)
                        Next
                    Next
                    tile.Dispose()
                Case SettingsInfo.BackgroundType.Photo '2 for photo
                    ' White base under the photo, which is then drawn with
                    ' Settings.BackgroundOpacity on top of it.
                    Dim br As New SolidBrush(Color.White)
                    dn.FillRectangle(br, New Rectangle(0, 0, desk.Width, desk.Height))
                    br.Dispose()
                    Dim bgpic As Image 'get background pic first...
                    ' A copy with an alpha channel, since libgdiplus fades only such a source.
                    Using photo As Image = Image.FromFile(Settings.BackgroundPhoto)
                        bgpic = New Bitmap(photo)
                    End Using
                    ' The destination rectangle is computed from the photo size and the screen
                    ' size by GetFillRectangle.
                    Dim fillRec As Rectangle = GetFillRectangle(bgpic.Size, sz)
                    DrawImageTransparent(dn, bgpic, fillRec, Settings.BackgroundOpacity)
                    bgpic.Dispose()
            End Select
            dn.Dispose()
            Return desk
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Picks PictureCount random top-left points and tilts inside a margin of 20% of ArtworkSize.
    ''' For example, ArtworkSize 128 gives a margin of 26, so on a 1920x1080 screen X falls in
    ''' 26..1867 and Y in 26..1027, because Random.Next excludes its upper bound.
    ''' </summary>
    Function GetScatteredLocations() As Location()
        Dim scrsz As Size = Screen.PrimaryScreen.Bounds.Size
        Dim res(Settings.PictureCount) As Location
        Dim leftrightMargin As Integer = CInt(Settings.ArtworkSize * 0.2)
        Dim rws As Integer = scrsz.Width - ((leftrightMargin * 2))
        Dim startTopBot As Integer = leftrightMargin
        Dim totheight As Integer = scrsz.Height - ((startTopBot * 2))
        Dim randX As Integer
        Dim randY As Integer
        Dim tilt As Integer
        Dim negpos As Integer
        Dim signpocket As Integer
        For p As Integer = 0 To Settings.PictureCount - 1
            randX = RAND.Next(leftrightMargin, rws) 'horizontal pos.
            randY = RAND.Next(startTopBot, totheight) 'vertical pos.
            ' The tilt magnitude is 0 to 20 degrees after rounding to an integer.
            tilt = CInt((RAND.NextDouble() * 20)) 'graphic rotated
            ' Next(8) yields 0..7, so 0-3 keep the tilt positive and 4-7 negate it, an even split.
            signpocket = RAND.Next(8)
            If signpocket < 4 Then negpos = tilt Else negpos = -tilt
            res(p).X = randX
            res(p).Y = randY
            res(p).Tilt = negpos
        Next
        Return res
    End Function
    ''' <summary>
    ''' Loads an image, fits it inside a maxsize square while keeping its aspect ratio, and draws it
    ''' over a soft drop shadow on a transparent canvas; returns Nothing if loading or drawing
    ''' fails.
    ''' </summary>
    Public Function GetScaledImage(ByVal filename As String, ByVal maxsize As Integer) As Bitmap
        Dim xtrasize As Integer
        'now adjust as picture percentages right:
        Select Case Settings.ArtworkSize
            Case Is < 200
                xtrasize = 1
            Case Is < 300
                xtrasize = 2
            Case Is < 400
                xtrasize = 3
        End Select
        Dim currentBitmap As Bitmap = Nothing
        Try
            currentBitmap = Image.FromFile(filename)
            Dim ratio As Single = CSng(currentBitmap.Width / currentBitmap.Height)
            Dim picWidth As Integer
            Dim picHeight As Integer
            ' The longer side becomes maxsize; an 800x600 file with maxsize 200 has a ratio of
            ' 1.333 and becomes 200x150.
            If ratio > 1 Then
                picWidth = maxsize
                picHeight = CInt(maxsize / ratio)
            ElseIf ratio = 1 Then
                picWidth = maxsize
                picHeight = maxsize
            Else
                picWidth = CInt(maxsize * ratio)
                picHeight = maxsize
            End If
            ' The canvas adds the offset plus 4% of maxsize on each axis; for the 200x150 example
            ' with offset 1 it is 209x159, so the shadow extends past the photo's right and bottom
            ' edges.
            Dim nb As New Bitmap(CInt(picWidth + xtrasize + (maxsize * 0.04)), CInt(picHeight + xtrasize + (maxsize * 0.04)), PixelFormat.Format32bppArgb)
            Dim dn As Graphics = Graphics.FromImage(nb)
            dn.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
            dn.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            DrawDropShadow(dn, System.Drawing.Color.Black, System.Drawing.Color.Transparent, New System.Drawing.Point(0, 0), New Size(nb.Width, nb.Height), 0.8, ShadowStyle.SoftSquare)
            dn.DrawImage(currentBitmap, xtrasize, xtrasize, picWidth, picHeight)
            dn.Dispose()
            currentBitmap.Dispose()
            Return nb

        Catch ex As Exception
            ' Releases the loaded file on failure; Exit Function then returns Nothing.
            If currentBitmap IsNot Nothing Then currentBitmap.Dispose()
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Draws a coloured placeholder rectangle for each picture at its entry in PictureLocations,
    ''' updating the form's progress bars and background as it goes. PictureLocations must hold at
    ''' least PictureCount entries.
    ''' </summary>
    Sub DrawImagesScatteredPreview(ByVal outFilename As String, ByVal desk As Image)
        If desk Is Nothing Then Exit Sub
        Dim drawtime As Single
        Dim totaltime As Single
        Dim dn As Graphics = Graphics.FromImage(desk)
        dn.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
        dn.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        Dim szy As Integer = Settings.ArtworkSize
        Dim tested As Integer = 0
        For i As Integer = 0 To Settings.PictureCount - 1
            If Not MainForm Is Nothing Then
                ' Progress is the share of pictures started: picture 25 of 50 shows 50. The value
                ' never reaches 100 inside the loop.
                MainForm.pb.Value = CInt((i / Settings.PictureCount) * 100)
                MainForm.pb.Refresh()

                MainForm.pb2.Value = CInt((i / Settings.PictureCount) * 100)
                MainForm.pb2.Refresh()
            End If

            ' The retry count is reset for each picture, so every picture gets its own three
            ' attempts.
            Dim tries As Integer = 0
TryAgain:
            If Settings.PictureCount <> 0 Then 'So if they delete images, pretty much just does background until timer comes through or image list updates.
                Try
                    ' Saving the graphics state lets each picture's transform be undone before the
                    ' next picture is drawn.
                    Dim state As Drawing2D.GraphicsState = dn.Save()
                    Dim szadd As Integer = RAND.Next(0, 10)
                    Dim widthheight As Single
                    Dim setDrawWidth As Integer
                    Dim setDrawHeight As Integer
                    ' Next(0, 10) gives 0..9, so four cases in ten draw a portrait placeholder and
                    ' six a landscape one; with ArtworkSize 128 these are 96x128 and 128x96.
                    If szadd <= 3 Then 'width based.
                        widthheight = 3 / 4 '0.75
                    Else
                        widthheight = 1.3333
                    End If
                    If widthheight > 1 Then 'Picture is wider than it is tall.
                        setDrawWidth = szy
                        setDrawHeight = CInt(szy / widthheight)
                    ElseIf widthheight = 1 Then 'same dims.
                        setDrawWidth = szy
                        setDrawHeight = szy
                    Else
                        setDrawWidth = CInt(szy * widthheight)
                        setDrawHeight = szy
                    End If
                    Dim tmat As New Drawing2D.Matrix
                    ' Rotation is appended before translation, so each rectangle turns about its
                    ' centre at the origin and is then moved into place.
                    tmat.Rotate(PictureLocations(i).Tilt, Drawing2D.MatrixOrder.Append)
                    ' Translating by half the size puts the rectangle's unrotated top-left corner
                    ' at the stored location.
                    tmat.Translate(PictureLocations(i).X + (setDrawWidth / 2), PictureLocations(i).Y + (setDrawHeight / 2), Drawing2D.MatrixOrder.Append)
                    dn.Transform = tmat 'in graph space.
                    Dim red As Integer
                    Dim green As Integer
                    Dim blue As Integer
                    Try
                        red = RAND.Next(0, 255)
                        green = RAND.Next(0, 255)
                        blue = RAND.Next(0, 255)
                        ' The rectangle is centred on the rotation point.
                        Using edge As New System.Drawing.Pen(System.Drawing.Color.FromArgb(225, 50, 50, 50)), fill As New SolidBrush(System.Drawing.Color.FromArgb(225, red, green, blue))
                            dn.DrawRectangle(edge, -setDrawWidth \ 2, -setDrawHeight \ 2, setDrawWidth, setDrawHeight)
                            dn.FillRectangle(fill, -setDrawWidth \ 2, -setDrawHeight \ 2, setDrawWidth, setDrawHeight)
                        End Using
                    Catch ex As Exception
                    End Try
                    dn.Restore(state)
                    tmat.Dispose()
                Catch ex As Exception
                    ' A failure that comes again each time is given up after three tries.
                    tries += 1
                    If tries < 3 Then GoTo TryAgain
                End Try
            End If
            ' Seconds since the previous clockit call, added to totaltime.
            drawtime = clockit()
            totaltime += drawtime
            tested += 1
            ' The form's background is refreshed only on every tenth picture, which shows progress
            ' without repainting after each rectangle.
            If tested >= 10 Then
                If Not MainForm Is Nothing Then
                    MainForm.BackgroundImage = desk
                    MainForm.Refresh()
                End If
                tested = 0
            End If

        Next
        ' Resets both progress bars before the finished image is shown.
        If Not MainForm Is Nothing Then
            MainForm.pb.Value = 0
            MainForm.pb.Refresh()

            MainForm.pb2.Value = 0
            MainForm.pb2.Refresh()
        End If

        dn.Dispose()
        MainForm.BackgroundImage = desk
        MainForm.Refresh()
    End Sub
    ''' <summary>
    ''' Paints a gray canvas, lays images in rows of equal squares that wrap at the screen width,
    ''' then saves BMP and JPEG copies of the result.
    ''' </summary>
    Sub DrawImagesTiled(ByVal outFilename As String, ByVal desk As Image)
        clockit()
        Dim myimages() As Image
        If myimages Is Nothing Then Exit Sub
        If myimages.Length = 0 Then Exit Sub
        Dim dimHW As Integer
        Dim TotalArea As Integer
        Dim maxsize As Integer
        Dim maxNum As Integer
        maxNum = UBound(myimages)
        TotalArea = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width * System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        ' Each square gets the screen area divided by 0.8 times the highest image index; 1920x1080
        ' with 11 images gives 2073600 / 8 = 259200, whose square root is a side of 509 pixels.
        dimHW = TotalArea / (maxNum * 0.8)
        maxsize = Math.Sqrt(dimHW)

        Dim scrsz As Size = Screen.PrimaryScreen.Bounds.Size
        Dim dn As Graphics = Graphics.FromImage(desk)
        dn.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
        dn.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        Dim br As New SolidBrush(Color.Gray)
        dn.FillRectangle(br, New Rectangle(0, 0, desk.Width, desk.Height))
        br.Dispose()
        Dim locleft As Integer = 0
        Dim loctop As Integer = 0
        For x As Integer = 0 To myimages.Length - 1
            Try
                dn.DrawImage(myimages(x), locleft, loctop, maxsize, maxsize)
            Catch ex As Exception
            End Try

            locleft += maxsize
            ' A row wraps only once the next left edge is past the screen width, so the last
            ' square in a row may be cut off.
            If locleft > scrsz.Width Then
                locleft = 0
                loctop += maxsize
            End If
        Next
        ' The output folder is created if needed before both saves.
        If Not IO.Directory.Exists(UserFolder) Then
            IO.Directory.CreateDirectory(UserFolder)
        End If
        desk.Save(outFilename, System.Drawing.Imaging.ImageFormat.Bmp)
        desk.Save(Replace(outFilename, ".bmp", ".jpg"), System.Drawing.Imaging.ImageFormat.Jpeg)
        myimages = Nothing
    End Sub
    ''' <summary>
    ''' Shows status text on the form; in quiet mode MainForm is Nothing and the message is dropped.
    ''' </summary>
    Sub UpdateUser(ByVal message As String)
        If Not MainForm Is Nothing Then
            MainForm.lblStatus.Text = message
            MainForm.lblStatus.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Returns the seconds since the previous call, computed as 100-nanosecond ticks divided by
    ''' 10,000,000, and returns 0 on the first call. Every call restarts the interval.
    ''' </summary>
    Function clockit() As Double
        If lastClockTicks = 0 Then
            clockit = 0
        Else
            clockit = (Date.Now.Ticks - lastClockTicks) / 10000000
        End If
        lastClockTicks = Date.Now.Ticks
    End Function
End Module
