''' <summary>
''' The rules that the jobs rest on.
''' </summary>
Public Class RuleTests

    Public Sub New()
        ' Each test gets a fresh picture folder, paths and Settings from NewHome.
        NewHome()
    End Sub

    <Fact>
    Public Sub APhotoBackgroundFillsTheScreen()
        ' A 400×200 photo filling a 100×100 screen is scaled by height to 200×100 and centred, so
        ' it starts at x = (100 − 200) / 2 = −50.
        Assert.Equal(New Rectangle(-50, 0, 200, 100), ImageTools.GetFillRectangle(New Size(400, 200), New Size(100, 100)))
    End Sub

    <Fact>
    Public Sub AScaledPhotoGetsRoomForItsShadow()
        Settings.ArtworkSize = 150
        Dim file As String = Path.Combine(Pictures, "wide.jpg")
        SavePhoto(file, Color.Red, New Size(400, 300))

        ' 400×300 fitted to 200 gives 200×150, and the shadow room adds 9 to each dimension,
        ' giving 209×159; a missing file gives Nothing.
        Dim scaled As Bitmap = GetScaledImage(file, 200)

        Assert.Equal(New Size(209, 159), scaled.Size)
        Assert.Null(GetScaledImage(Path.Combine(Pictures, "none.jpg"), 200))
    End Sub

    <Fact>
    Public Sub ScatteredLocationsStayInsideTheMargins()
        Settings.ArtworkSize = 150
        Settings.PictureCount = 40
        Dim screenSize As Size = Screen.PrimaryScreen.Bounds.Size

        ' Forty pictures get 41 locations: the first 40 lie between 30 and the screen size less 61
        ' and tilt by at most 20 either way, and the last is empty.
        Dim locations() As Module1.Location = GetScatteredLocations()

        Assert.Equal(41, locations.Length)
        For i As Integer = 0 To 39
            Assert.InRange(locations(i).X, 30, screenSize.Width - 61)
            Assert.InRange(locations(i).Y, 30, screenSize.Height - 61)
            Assert.InRange(locations(i).Tilt, -20, 20)
        Next
        Assert.Equal(New Module1.Location(), locations(40))
    End Sub

    <Fact>
    Public Sub FilesAndFoldersAreListedRootFirst()
        Dim deep As String = Path.Combine(Pictures, "sub", "deeper")
        Directory.CreateDirectory(deep)
        SavePhoto(Path.Combine(deep, "deep.jpg"), Color.Red, New Size(10, 10))
        IO.File.WriteAllText(Path.Combine(Pictures, "notes.txt"), "")

        ' Folders come parent before child and files root first, then by folder, so magenta.jpg is
        ' fifth and deep.jpg sixth; notes.txt never matches.
        Assert.Equal({Path.Combine(Pictures, "sub")}, GetFolders(Pictures, False))
        Assert.Equal({Path.Combine(Pictures, "sub"), deep}, GetFolders(Pictures, True))
        Assert.Equal(4, GetFiles(Pictures, False, "*.jpg").Length)
        Dim all() As String = GetFiles(Pictures, True, "*.jpg")
        Assert.Equal(6, all.Length)
        Assert.Equal(Path.Combine(Pictures, "sub", "magenta.jpg"), all(4))
        Assert.Equal(Path.Combine(deep, "deep.jpg"), all(5))
        ' A list of names matches those files only below the root, and only when subfolders are
        ' on.
        Assert.Empty(GetFiles(Pictures, False, {"magenta.jpg"}))
        Assert.Equal({Path.Combine(Pictures, "sub", "magenta.jpg")}, GetFiles(Pictures, True, {"magenta.jpg"}))
        Assert.Throws(Of DirectoryNotFoundException)(Function() GetFiles(Path.Combine(Pictures, "missing"), False, "*.jpg"))
    End Sub

    <Fact>
    Public Sub APreviewThatCannotPlaceAPictureStillEnds()
        Settings.PictureCount = 3
        PictureLocations = New Module1.Location(0) {}
        MainForm = New Form1()
        Dim desk As Image = CreateBackground()

        ' With one location for three pictures, a background thread keeps a preview that never
        ' ends from holding the test run open; the join waits 30 seconds.
        Dim t As New Threading.Thread(Sub() DrawImagesScatteredPreview(OutPutFile, desk))
        t.IsBackground = True
        t.Start()
        Dim ended As Boolean = t.Join(30000)
        MainForm = Nothing
        Assert.True(ended, "the preview retries the same picture for ever")
    End Sub

    <Fact>
    Public Sub RandomSettingsStayInTheirRanges()
        Dim tiles() As String = Directory.GetFiles(appLocation & "res" & Path.DirectorySeparatorChar & "tiles", "*.jpg")
        For i As Integer = 1 To 30
            ' Thirty draws let each random branch show; the top folder's 4 photos give a count
            ' from CInt(0.8) = 1 to 3, and sub alone gives 0.
            Dim s As SettingsInfo = SettingsInfo.GenerateRandomSettings()

            Assert.False(s.FirstTimeStartup)
            Assert.InRange(s.ArtworkSize, 100, 199)
            If s.Background = SettingsInfo.BackgroundType.Tile Then
                Assert.Contains(s.BackgroundTile, tiles)
            Else
                Assert.Equal(SettingsInfo.BackgroundType.Color, s.Background)
                Assert.InRange(Math.Max(s.BackgroundColor.R, Math.Max(s.BackgroundColor.G, s.BackgroundColor.B)), 0, 254)
            End If
            Assert.Contains(s.PhotoPath, {Pictures, Path.Combine(Pictures, "sub")})
            Dim found As Integer = GetFiles(s.PhotoPath, s.IncludeSubfolders, "*.jpg").Length
            Assert.InRange(s.PictureCount, CInt(found * 0.2), Math.Max(found - 1, 0))
        Next
    End Sub
End Class
