Imports System.Reflection

''' <summary>
''' One test a job, through Module1 and Form1 as Sub Main joins them.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own home from NewHome,
    ''' which also resets the module's paths, cache and settings; Dispose deletes it.
    ''' </summary>
    Private home As String = NewHome()

    ''' <summary>
    ''' Saves the settings with an orange background and starts the built program as a user would,
    ''' with HOME at the test's home; fails unless it exits by itself without error. Returns what
    ''' it printed.
    ''' </summary>
    Private Function RunProgram(ByVal args As String) As String
        ' Orange lets the checks tell whether the child read the saved settings: a quiet run
        ' should come out mostly orange, a random one should not.
        Settings.BackgroundColor = New SettingsInfo.ColorRGB(Orange.R, Orange.G, Orange.B)
        SaveSettings()
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Photo Stacker.exe") & """ " & args)
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        ' HOME sends the child's user folders into this test's home, and dropping the two XDG
        ' variables inherited from NewHome leaves the child to find them from HOME alone, as a
        ' user's start would.
        start.EnvironmentVariables("HOME") = home
        start.EnvironmentVariables.Remove("XDG_PICTURES_DIR")
        start.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        Using p As Process = Process.Start(start)
            ' Reading the output before waiting keeps a full pipe from stalling the child until
            ' the two-minute wait runs out.
            Dim output As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync()
            Dim exited As Boolean = p.WaitForExit(120000)
            If Not exited Then p.Kill()
            Assert.True(exited, "the program did not exit")
            Assert.Equal(0, p.ExitCode)
            Return output.Result
        End Using
    End Function

    Private Sub SaveSettings()
        ' A fresh home has no user folder yet, so it is made before the settings are written into
        ' it.
        Directory.CreateDirectory(UserFolder)
        Settings.SerializeSettings(settingsFile)
    End Sub

    Private Function SaveAndOpenWindow() As Form1
        ' The window gets the settings back from the file, as a real start would, and sits in
        ' MainForm so that Dispose closes it; DoEvents runs the messages queued by showing it.
        SaveSettings()
        Settings = SettingsInfo.DeserializeSettings(settingsFile)
        MainForm = New Form1()
        MainForm.Show()
        Application.DoEvents()
        Return MainForm
    End Function

    Private Sub RaiseMouseUp(ByVal ctl As Control)
        ' OnMouseUp is protected, so reflection raises it; the tests set a control's value first
        ' and then raise this event with no button and no clicks.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ctl, {New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both workers are joined through StopRunning before the home is deleted, so no thread is
        ' still using its files; either may be Nothing when a test never started it.
        If MainForm IsNot Nothing Then MainForm.Close()
        MainForm = Nothing
        If cache IsNot Nothing AndAlso cache.IsRunning Then cache.StopRunning()
        If backgen IsNot Nothing AndAlso backgen.IsRunning Then backgen.StopRunning()
        cache = Nothing
        backgen = Nothing
        Directory.Delete(home, True)
    End Sub

    <Fact>
    Public Sub QuietWritesTheWallpaperFromTheSavedSettings()
        ' The quiet run should write both a .bmp and a .jpg, each mostly the saved orange and
        ' showing every photo colour within Near's 40 a channel.
        Assert.Contains("wallpaper: " & OutPutFile, RunProgram("/quiet"))

        For Each file As String In {OutPutFile, Replace(OutPutFile, ".bmp", ".jpg")}
            Dim counts As Dictionary(Of Integer, Integer) = ColorCounts(file)
            Assert.True(Near(Orange, Dominant(counts)))
            For Each c As Color In PhotoColors
                Assert.True(Shows(counts, c), c.Name & " is missing from " & file)
            Next
        Next

        ' A background photo that is gone makes no wallpaper.
        File.Delete(OutPutFile)
        Settings.Background = SettingsInfo.BackgroundType.Photo
        Settings.BackgroundPhoto = Path.Combine(home, "gone.jpg")
        ' The earlier wallpaper was deleted just above, so the Exists check sees only what this
        ' run writes.
        Assert.DoesNotContain("wallpaper:", RunProgram("/quiet"))
        Assert.False(File.Exists(OutPutFile))

        ' A picture folder that is gone leaves the background alone.
        Settings.Background = SettingsInfo.BackgroundType.Color
        Directory.Delete(Pictures, True)
        ' Even with no picture folder the run prints the wallpaper line, and the result is still
        ' mostly orange.
        Assert.Contains("wallpaper: " & OutPutFile, RunProgram("/quiet"))
        Assert.True(Near(Orange, Dominant(ColorCounts(OutPutFile))))
    End Sub

    <Fact>
    Public Sub QuietRandomWritesTheWallpaperFromRandomSettings()
        Assert.Contains("wallpaper: " & OutPutFile, RunProgram("/quiet /random"))

        Using bmp As New Bitmap(OutPutFile)
            ' /random replaces the saved settings, so the corner pixel should differ from the
            ' saved orange.
            Assert.NotEqual(Orange.ToArgb(), bmp.GetPixel(0, 0).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowOpensWithTheSavedSettings()
        Settings.PictureCount = 50
        Dim tile As String = appLocation & "res" & Path.DirectorySeparatorChar & "tiles" & Path.DirectorySeparatorChar & "tile3.jpg"
        Settings.Background = SettingsInfo.BackgroundType.Tile
        Settings.BackgroundTile = tile

        ' Fifty pictures are saved, but the folder holds only four photos at its top level, so the
        ' window lowers the count, the slider's maximum and its label to 4.
        Dim form As Form1 = SaveAndOpenWindow()

        Assert.Equal(4, Settings.PictureCount)
        Assert.Equal(4, form.trkCount.Maximum)
        Assert.Equal("(4)", form.lblMaxCount.Text)
        Assert.Equal(5, form.listBackground.Items.Count)
        Assert.NotNull(form.BackgroundImage)
        Assert.Equal(tile, Settings.BackgroundTile)
    End Sub

    <Fact>
    Public Sub RefreshPreviewsEachKindOfBackground()
        Dim form As Form1 = SaveAndOpenWindow()
        Dim before As Image = form.BackgroundImage

        form.picColor.BackColor = Orange
        form.btnRefresh.PerformClick()
        Assert.NotSame(before, form.BackgroundImage)
        ' The locations hold one entry more than the picture count;
        ' ScatteredLocationsStayInsideTheMargins shows the extra one is empty.
        Assert.Equal(Settings.PictureCount + 1, PictureLocations.Length)
        Assert.True(Near(Orange, Dominant(ColorCounts(form.BackgroundImage))))

        form.radBackTile.Checked = True
        form.listBackground.Items(2).Selected = True
        ' Picking the third tile and refreshing switches the settings to Tile, and the preview's
        ' most common colour should match the tile's corner pixel.
        form.btnRefresh.PerformClick()
        Assert.Equal(SettingsInfo.BackgroundType.Tile, Settings.Background)
        Using tile As New Bitmap(Settings.BackgroundTile)
            Assert.True(Near(tile.GetPixel(0, 0), Dominant(ColorCounts(form.BackgroundImage))))
        End Using

        ' A red photo at opacity 0.3 over white.
        Settings.BackgroundPhoto = Path.Combine(Pictures, "Red.jpg")
        form.radBackPic.Checked = True
        form.btnRefresh.PerformClick()
        Assert.Equal(SettingsInfo.BackgroundType.Photo, Settings.Background)
        ' Over white, 0.3 of red keeps red at 255 and leaves 0.7 × 255 = 178.5, shown as 178, in
        ' green and blue.
        Assert.True(Near(Color.FromArgb(255, 178, 178), Dominant(ColorCounts(form.BackgroundImage))))
    End Sub

    <Fact>
    Public Sub GenerateWritesTheWallpaperOnItsGenerator()
        Dim form As Form1 = SaveAndOpenWindow()
        Dim offThread As Boolean
        ' The handler records whether any status change came from a thread other than the
        ' window's; WaitUntil pumps messages so updates passed back to the window get run.
        AddHandler form.lblStatus.TextChanged, Sub() offThread = offThread Or form.InvokeRequired

        form.btnGenerate.PerformClick()
        WaitUntil(Function() Not backgen.IsRunning)
        Assert.False(offThread, "the generator changed the window from its own thread")

        Dim counts As Dictionary(Of Integer, Integer) = ColorCounts(OutPutFile)
        For Each c As Color In PhotoColors
            Assert.True(Shows(counts, c), c.Name & " is missing")
        Next
        Assert.True(File.Exists(Replace(OutPutFile, ".bmp", ".jpg")))
        Assert.Equal("Generate", form.btnGenerate.Text)
    End Sub

    <Fact>
    Public Sub CancelStopsARunningGenerate()
        ' Thirty-six larger grey photos plus the four coloured ones make 40 to place, so the run
        ' lasts long enough to be cancelled midway.
        For i As Integer = 1 To 36
            SavePhoto(Path.Combine(Pictures, i & ".jpg"), Color.Gray, New Size(400, 300))
        Next
        Settings.PictureCount = 40
        Dim form As Form1 = SaveAndOpenWindow()
        ' The cacher started with the window must finish first, or it could refill the table
        ' cleared next.
        WaitUntil(Function() Not cache.IsRunning)
        ' The generator then caches each picture that it places.
        imgHT = Nothing

        form.btnGenerate.PerformClick()
        ' The generator is kept here because the second click clears backgen, as asserted below.
        Dim generator As BackgroundGenerator = backgen
        ' A first entry in the table means the generator has begun placing pictures, so the second
        ' click cancels a run in progress.
        WaitUntil(Function() imgHT IsNot Nothing AndAlso imgHT.Count > 0)
        form.btnGenerate.PerformClick()
        Dim placed As Integer = imgHT.Count

        Assert.Null(backgen)
        Assert.Equal("Generate", form.btnGenerate.Text)
        Assert.Equal("Generate", form.btnGenerate2.Text)
        WaitUntil(Function() Not generator.IsRunning)
        ' The picture in hand may still be cached after the click, so at most one more entry
        ' appears, and no wallpaper is written.
        Assert.InRange(imgHT.Count, placed, placed + 1)
        Assert.False(File.Exists(OutPutFile))
    End Sub

    <Fact>
    Public Sub IncludeSubfoldersRecountsThePictures()
        Dim form As Form1 = SaveAndOpenWindow()

        form.chkIncludeSubfolders.Checked = True
        ' Subfolders add sub's magenta.jpg, raising the count from 4 to 5.
        RaiseMouseUp(form.chkIncludeSubfolders)

        Assert.True(Settings.IncludeSubfolders)
        Assert.Equal("(5)", form.lblMaxCount.Text)
        Assert.Equal(5, form.trkCount.Maximum)
    End Sub

    <Fact>
    Public Sub ClosingSavesTheSettingsThatTheNextStartReads()
        Dim form As Form1 = SaveAndOpenWindow()
        ' With the user folder gone, the settings read below can only come from closing the
        ' window.
        IO.Directory.Delete(UserFolder, True)

        form.trkSize.Value = 222
        RaiseMouseUp(form.trkSize)
        form.Close()

        Settings = SettingsInfo.DeserializeSettings(settingsFile)
        Assert.Equal(222, Settings.ArtworkSize)
        MainForm = New Form1()
        MainForm.Show()
        Assert.Equal(222, MainForm.trkSize.Value)
    End Sub

    <Fact>
    Public Sub AFirstStartGetsTheDefaults()
        ' A fresh home has no settings file, so reading gives a first start's defaults: the home's
        ' picture folder with a trailing separator and four pictures.
        Settings = SettingsInfo.DeserializeSettings(settingsFile)

        Assert.True(Settings.FirstTimeStartup)
        Assert.Equal(Pictures & Path.DirectorySeparatorChar, Settings.PhotoPath)
        Assert.Equal(4, Settings.PictureCount)
        Assert.Equal(&H77, Settings.BackgroundColor.R)

        Directory.CreateDirectory(UserFolder)
        ' A truncated file is read as a first start too.
        IO.File.WriteAllText(settingsFile, "<SettingsInfo><ArtworkSize>x")
        Assert.True(SettingsInfo.DeserializeSettings(settingsFile).FirstTimeStartup)
    End Sub

    <Fact>
    Public Sub TheCacherFillsTheCacheThatGenerateDrawsFrom()
        StartImageCacher()
        WaitUntil(Function() Not cache.IsRunning)

        ' Only the four top-level photos are cached; sub's magenta.jpg is left out.
        Assert.Equal(4, imgHT.Count)
        Dim red As String = Path.Combine(Pictures, "Red.jpg")

        ' The generator draws red from the cached copy, here painted cyan.
        Using g As Graphics = Graphics.FromImage(CType(imgHT(red), Bitmap))
            g.Clear(Color.Cyan)
        End Using
        ' Cyan and no red in the output means the generator drew the cached copy rather than
        ' reading Red.jpg.
        PictureLocations = GetScatteredLocations()
        backgen = New BackgroundGenerator(OutPutFile, CreateBackground())
        backgen.StartRunning()
        WaitUntil(Function() Not backgen.IsRunning)
        Dim counts As Dictionary(Of Integer, Integer) = ColorCounts(OutPutFile)
        Assert.True(Shows(counts, Color.Cyan))
        Assert.False(Shows(counts, Color.Red))
    End Sub

    <Fact>
    Public Sub TheCacherEndsOnClosingAndWithoutAFolder()
        ' While the form is closing the cacher makes the table and leaves before adding a photo,
        ' so it ends empty.
        FormIsClosing = True
        StartImageCacher()
        WaitUntil(Function() Not cache.IsRunning)
        Assert.Equal(0, imgHT.Count)

        FormIsClosing = False
        imgHT = Nothing
        ' GetFiles throws for a missing folder before the table is made, so it stays Nothing; the
        ' cacher swallows the error and still clears IsRunning.
        Settings.PhotoPath = Path.Combine(home, "missing")
        StartImageCacher()
        WaitUntil(Function() Not cache.IsRunning)
        Assert.Null(imgHT)
    End Sub

    <Fact>
    Public Sub TheUpdateCheckReadsTheServersVersion()
        Using server As New VersionServer("9.9.9")
            Assert.Equal("9.9.9", Settings.CheckLatestVersion(server.Url & "software/photostacker_latest_version.txt"))
        End Using
        ' Nothing answers on port 1 of this machine, so the check fails and falls back to the
        ' running version.
        Assert.Equal(Application.ProductVersion, Settings.CheckLatestVersion("http://127.0.0.1:1/software/photostacker_latest_version.txt"))
    End Sub

    <Fact>
    Public Sub AutomaticUpdatesAskOnlyWhenOnAndDue()
        ' The default proxy is pointed at the server and restored in Finally, so later tests do
        ' not reach it.
        Dim proxy As Net.IWebProxy = Net.WebRequest.DefaultWebProxy
        Using server As New VersionServer("9.9.9")
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy(server.Url)
            Try
                ' A skipped version, so that no check here can open the prompt.
                Settings.NewestVersion = "9.9.9"
                Settings.SkipVersion = True
                Dim old As Date = Today.AddDays(-20)
                Settings.LastUpdateCheck = old
                ' Checks off, none is sent even when 20 days are due; on but checked 3 days ago,
                ' none either; on and 20 days ago, exactly one, and the date moves to today.
                Settings.AutoUpdateCheck = False
                Settings.RunAutomaticUpdates()
                Assert.Equal(0, server.Requests)

                Settings.AutoUpdateCheck = True
                Settings.LastUpdateCheck = Today.AddDays(-3)
                Settings.RunAutomaticUpdates()
                Assert.Equal(0, server.Requests)

                Settings.LastUpdateCheck = old
                Settings.RunAutomaticUpdates()
                Assert.Equal(1, server.Requests)
                Assert.Equal(Today, Settings.LastUpdateCheck)
            Finally
                Net.WebRequest.DefaultWebProxy = proxy
            End Try
        End Using
    End Sub
End Class
