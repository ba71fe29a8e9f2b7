Imports System.Linq
''' <summary>
''' Gives each test a fresh home in the temp folder, with Module1's files and the user folders
''' pointed into it, and reads the colours of the pictures that the program makes.
''' </summary>
Module TestHome
    ' Four photos in the picture folder, landscape and portrait, and one in a subfolder.
    Friend ReadOnly PhotoColors() As Color = {Color.Red, Color.Blue, Color.Lime, Color.Yellow}
    Friend ReadOnly SubfolderColor As Color = Color.Magenta
    Friend ReadOnly Orange As Color = Color.FromArgb(200, 120, 40)
    Friend Pictures As String

    Function NewHome() As String
        Dim home As String = Path.Combine(Path.GetTempPath(), "photostacker-" & Guid.NewGuid().ToString("N"))
        Pictures = Path.Combine(home, "Pictures")
        Directory.CreateDirectory(Path.Combine(Pictures, "sub"))
        Dim sizes() As Size = {New Size(200, 150), New Size(150, 200), New Size(300, 200), New Size(120, 160)}
        For i As Integer = 0 To PhotoColors.Length - 1
            SavePhoto(Path.Combine(Pictures, PhotoColors(i).Name & ".jpg"), PhotoColors(i), sizes(i))
        Next
        SavePhoto(Path.Combine(Pictures, "sub", "magenta.jpg"), SubfolderColor, New Size(200, 100))
        ' The program finds My Pictures and its settings folder as it does under HOME.
        Environment.SetEnvironmentVariable("XDG_PICTURES_DIR", Pictures)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(home, ".config"))
        UserFolder = Path.Combine(home, ".config", "Dordebex", "Photo Stacker") & Path.DirectorySeparatorChar
        OutPutFile = UserFolder & "desktop.bmp"
        settingsFile = UserFolder & "settings.xml"
        imgHT = Nothing
        FormIsClosing = False
        Settings = SettingsInfo.GenerateDefaultSettings()
        Return home
    End Function

    Sub SavePhoto(ByVal file As String, ByVal c As Color, ByVal sz As Size)
        Using bmp As New Bitmap(sz.Width, sz.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(c)
            End Using
            bmp.Save(file, Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    ''' <summary>
    ''' How often each colour occurs, on a grid of every third pixel.
    ''' </summary>
    Function ColorCounts(ByVal img As Image) As Dictionary(Of Integer, Integer)
        Dim res As New Dictionary(Of Integer, Integer)
        Using bmp As New Bitmap(img)
            For y As Integer = 0 To bmp.Height - 1 Step 3
                For x As Integer = 0 To bmp.Width - 1 Step 3
                    Dim argb As Integer = bmp.GetPixel(x, y).ToArgb()
                    If res.ContainsKey(argb) Then res(argb) += 1 Else res(argb) = 1
                Next
            Next
        End Using
        Return res
    End Function

    Function ColorCounts(ByVal file As String) As Dictionary(Of Integer, Integer)
        Using img As Image = Image.FromFile(file)
            Return ColorCounts(img)
        End Using
    End Function

    Function Near(ByVal a As Color, ByVal b As Color) As Boolean
        Return Math.Abs(CInt(a.R) - b.R) < 40 AndAlso Math.Abs(CInt(a.G) - b.G) < 40 AndAlso Math.Abs(CInt(a.B) - b.B) < 40
    End Function

    Function Shows(ByVal counts As Dictionary(Of Integer, Integer), ByVal c As Color) As Boolean
        Return counts.Keys.Any(Function(k) Near(Color.FromArgb(k), c))
    End Function

    Function Dominant(ByVal counts As Dictionary(Of Integer, Integer)) As Color
        Return Color.FromArgb(counts.OrderByDescending(Function(p) p.Value).First().Key)
    End Function

    ''' <summary>
    ''' Pumps the window's messages, as its thread would, until done or a minute has passed.
    ''' </summary>
    Sub WaitUntil(ByVal done As Func(Of Boolean))
        Dim timeout As Date = Date.Now.AddMinutes(1)
        Do Until done() OrElse Date.Now > timeout
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(done(), "timed out")
    End Sub
End Module

''' <summary>
''' Answers GET /software/photostacker_latest_version.txt with a version, on a free port of this
''' machine, and counts the requests.
''' </summary>
Class VersionServer
    Implements IDisposable

    Private listener As New Net.HttpListener()
    Public Url As String
    Public Requests As Integer

    Public Sub New(ByVal version As String)
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, Net.IPEndPoint).Port & "/"
        probe.Stop()
        ' A request through a proxy keeps its own host, which only a wildcard prefix takes.
        listener.Prefixes.Add(Replace(Url, "127.0.0.1", "+"))
        listener.Start()
        Dim t As New Threading.Thread(
            Sub()
                Try
                    Do
                        Dim context As Net.HttpListenerContext = listener.GetContext()
                        Requests += 1
                        Dim body() As Byte = Text.Encoding.UTF8.GetBytes(version)
                        If context.Request.Url.AbsolutePath = "/software/photostacker_latest_version.txt" Then
                            context.Response.OutputStream.Write(body, 0, body.Length)
                        Else
                            context.Response.StatusCode = 404
                        End If
                        context.Response.Close()
                    Loop
                Catch ex As Exception
                    'stopped.
                End Try
            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub
End Class
