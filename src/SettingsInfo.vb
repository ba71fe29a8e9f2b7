' Holds each user option as a public read/write property, so XmlSerializer can save and load the
' whole object at once. Instances come from one of three places: reading the settings file,
' building fixed defaults, or drawing random values for quiet runs. Both reading and random
' generation fall back to the defaults on failure. The update check lives on the same object, so
' its results in LastUpdateCheck, NewestVersion and SkipVersion persist only when the settings are
' serialized again.
Imports System.IO
Imports System.Xml.Serialization
Imports System.Windows.Forms

Public Class SettingsInfo
    Public Property PictureCount As Integer '0 when startup & no photos loaded.
    Public Property ArtworkSize As Integer '100 - 500 pixels (range)
    ''' <summary>
    ''' Stored as three public integer fields, which XmlSerializer writes as separate values.
    ''' </summary>
    Public Structure ColorRGB
        Public R As Integer
        Public G As Integer
        Public B As Integer
        Public Sub New(ByVal newR As Integer, ByVal newG As Integer, ByVal newB As Integer)
            R = newR
            G = newG
            B = newB
        End Sub
    End Structure

    Public Enum LayoutStyle
        Scattered = 0
        Tiled = 1
    End Enum
    Public Property Layout As LayoutStyle
    Public Enum BackgroundType
        Color = 0
        Tile = 1
        Photo = 2
    End Enum
    Public Property Background As BackgroundType
    Public Property BackgroundColor As ColorRGB
    Public Property BackgroundTile As String
    Public Property BackgroundPhoto As String
    Public Property BackgroundOpacity As Single 'doesn't show in pic option.
    Public Property PictureOpacity As Single ' range is from 0.5 to 1.0

    Public Property PhotoPath As String
    Public Property IncludeSubfolders As Boolean
    Public Property FirstTimeStartup As Boolean

    ''' <summary>
    ''' Builds settings for an unattended run: always the Scattered layout, a random tile from
    ''' res/tiles or a random colour, a random picture folder under My Pictures and a random picture
    ''' count. Any exception yields the defaults instead.
    ''' </summary>
    Public Shared Function GenerateRandomSettings()
        Try
            Randomize()

            Dim res As New SettingsInfo
            With res
                .Layout = LayoutStyle.Scattered
                Dim mypics() As String = IO.Directory.GetFiles(appLocation & "res" & System.IO.Path.DirectorySeparatorChar & "tiles" & System.IO.Path.DirectorySeparatorChar, "*.jpg")
                If .Layout = LayoutStyle.Scattered Then
                    ' The upper bound is 1.5 times the highest tile index, so picks past the list
                    ' choose a colour; with six tiles, UBound 5 gives 7.5, which rounds to 8, and
                    ' picks 6 and 7 mean a colour.
                    Dim pickone As Integer = RAND.Next(0, (UBound(mypics) * 1.5))
                    If pickone > UBound(mypics) Then
                        Dim r As Integer = RAND.Next(0, 255)
                        Dim g As Integer = RAND.Next(0, 255)
                        Dim b As Integer = RAND.Next(0, 255)
                        .BackgroundColor = New SettingsInfo.ColorRGB(r, g, b)
                        .Background = SettingsInfo.BackgroundType.Color
                    Else
                        .BackgroundTile = mypics(pickone)
                        .Background = SettingsInfo.BackgroundType.Tile
                    End If
                    ' Random.Next excludes its upper bound, so the artwork size is 100..199
                    ' pixels.
                    .ArtworkSize = RAND.Next(100, 200)
                End If

                .PictureOpacity = 1
                .BackgroundOpacity = 0.3
                .FirstTimeStartup = False
                ' Next(0, 2) returns 0 or 1, so subfolders are included half the time.
                Dim whichsub As Integer = RAND.Next(0, 2)
                If whichsub = 0 Then
                    .IncludeSubfolders = True
                Else
                    .IncludeSubfolders = False
                End If
                ' The candidates are the folders GetFolders returns for My Pictures, with My
                ' Pictures itself appended at the end, so the random pick below always has at
                ' least that folder.
                Dim options() As String = GetFolders(System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures), True)
                ReDim Preserve options(UBound(options) + 1)
                options(UBound(options)) = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
                Dim wh As Integer = RAND.Next(0, UBound(options) + 1)
                .PhotoPath = options(wh)
                If IO.Directory.Exists(.PhotoPath) Then
                    Dim files() As String
                    Try
                        files = GetFiles(.PhotoPath, .IncludeSubfolders, "*.jpg")
                        ' More than 100 JPEGs gives 10..99 pictures; otherwise the count runs from
                        ' 20% of the files to one less than their number, so 40 files gives 8..39
                        ' and no files gives 0.
                        If files.Length > 100 Then
                            .PictureCount = RAND.Next(10, 100)
                        Else
                            .PictureCount = RAND.Next(files.Length * 0.2, files.Length)
                        End If
                    Catch ex As Exception
                        .PictureCount = 0
                    End Try
                End If
            End With
            Return res
        Catch ex As Exception
            Return GenerateDefaultSettings()
        End Try
    End Function
    ''' <summary>
    ''' Fixed starting options for a missing or unreadable settings file, with the first-run flag
    ''' set so Main shows the startup dialog.
    ''' </summary>
    Shared Function GenerateDefaultSettings() As SettingsInfo
        Dim settings As New SettingsInfo
        With settings
            .ArtworkSize = 128
            .BackgroundColor = New SettingsInfo.ColorRGB(&H77, &H88, &H99)
            .BackgroundTile = ""
            .Background = BackgroundType.Color
            .Layout = LayoutStyle.Scattered
            .IncludeSubfolders = False
            .PhotoPath = System.Environment.GetFolderPath(Environment.SpecialFolder.MyPictures) & System.IO.Path.DirectorySeparatorChar
            .BackgroundOpacity = 0.3
            .FirstTimeStartup = True
            .PictureOpacity = 1
            .AutoUpdateCheck = True
            ' With LastUpdateCheck set to now and NewestVersion set to the running version,
            ' RunAutomaticUpdates stays quiet for 14 days and finds no skipped version.
            .LastUpdateCheck = DateTime.Now
            .SkipVersion = False
            .NewestVersion = Application.ProductVersion
            If IO.Directory.Exists(.PhotoPath) Then
                Dim files() As String
                Try
                    files = GetFiles(.PhotoPath, .IncludeSubfolders, "*.jpg")
                    ' PictureCount is capped at 50, set to 1 if listing the files throws, and left
                    ' at 0 when the folder does not exist.
                    If files.Length > 50 Then
                        .PictureCount = 50
                    Else
                        .PictureCount = files.Length
                    End If
                Catch ex As Exception
                    .PictureCount = 1
                End Try

            End If
        End With
        Return settings
    End Function
    ' functions to write & read options from file.
    Public Sub SerializeSettings(ByVal setfile As String)
        ' Writes this object to setfile, replacing any existing file; every error is swallowed, so
        ' the caller gets no sign that a save failed.
        Try
            Dim mySerializer As XmlSerializer
            mySerializer = New XmlSerializer(GetType(SettingsInfo))
            Dim myFileStream As System.IO.FileStream = New System.IO.FileStream(setfile, FileMode.Create)
            mySerializer.Serialize(myFileStream, Me)
            myFileStream.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads settings from setfile; a missing, locked or malformed file yields fresh defaults,
    ''' including the first-run flag.
    ''' </summary>
    Public Shared Function DeserializeSettings(ByVal setfile As String) As SettingsInfo
        'does the deserializing doing get xml text from file then put it in settings.
        Try
            Dim mySerializer As XmlSerializer
            mySerializer = New XmlSerializer(GetType(SettingsInfo))
            ' The Using block closes the stream even though the Return happens inside it.
            Using myFileStream As System.IO.FileStream = New System.IO.FileStream(setfile, FileMode.Open)
                Return CType(mySerializer.Deserialize(myFileStream), SettingsInfo)
            End Using
        Catch ex As Exception
            Return GenerateDefaultSettings()
        End Try
    End Function

    Public Property LastUpdateCheck As Date
    Public Property NewestVersion As String
    Public Property SkipVersion As Boolean
    Public Property AutoUpdateCheck As Boolean

    ''' <summary>
    ''' Checks for a newer release at most once every 14 days, and prompts unless the user has
    ''' already chosen to skip the exact version reported.
    ''' </summary>
    Sub RunAutomaticUpdates()
        'if disabled, return
        'if LastUpdateCheck.AddDays(14) > Today.Date, return
        If AutoUpdateCheck = False Then Exit Sub
        If LastUpdateCheck.AddDays(14) > Today Then Exit Sub
        'check the file on the server last revision
        Dim webversion As String = CheckLatestVersion("http://www.dordebex.example/software/photostacker_latest_version.txt")
        ' The check date is recorded whether or not the request succeeded, so a failed check also
        ' waits another 14 days.
        LastUpdateCheck = Today
        'check the local files current version number
        Dim localversion As String = Application.ProductVersion
        'if theyre the same, return
        If webversion = localversion Then Exit Sub
        'if theyre not the same, check if new version is the one 
        'last skipped. if it is AND skiplatest is true, return
        If webversion = NewestVersion AndAlso SkipVersion = True Then
            Exit Sub
        Else
            'otherwise make a prompt saying a new version is available,
            'if the user says yes start the browser
            'and nagivate to the page. if they say skip this version
            'then skiplatest is set to true.
            NewestVersion = webversion
            ' Recording the reported version and clearing SkipVersion here means a No answer below
            ' skips only this version, while a later, different version prompts again.
            SkipVersion = False
            Select Case MessageBox.Show("An update to Photo Stacker (version " & webversion & ") is available." & vbCrLf & "Would you like to download it now?", "Update Available", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                ' Yes opens the website; No sets SkipVersion, so the same version stays silent
                ' next time; Cancel leaves it cleared, so the prompt returns after the next
                ' interval.
                Case DialogResult.Yes
                    Try
                        Process.Start("http://www.dordebex.example")
                    Catch ex As Exception
                        MsgBox("There was an error launching the dordebex.example webpage.")
                    End Try
                Case DialogResult.No
                    SkipVersion = True
                Case DialogResult.Cancel
                    'nothing yet, leaving this here.
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Returns the whole body of the version file as text; any network or read failure returns the
    ''' running version, which RunAutomaticUpdates treats as up to date.
    ''' </summary>
    Function CheckLatestVersion(ByVal versionfile As String) As String
        Try
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(versionfile)
            Dim response As System.Net.HttpWebResponse = request.GetResponse()
            Dim objs As IO.Stream = response.GetResponseStream()
            request = Nothing
            response = Nothing

            ' Open the streams.
            Dim objreader As StreamReader
            objreader = New StreamReader(objs)
            Dim verset As String = objreader.ReadToEnd()

            ' Cleanup
            objreader.Close()
            Return verset
        Catch ex As Exception
            Return Application.ProductVersion
        End Try
    End Function

End Class
