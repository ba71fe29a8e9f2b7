' Turns the user's choices (photo folder, picture count, artwork size, and a background of plain
' colour, tile or chosen photo) into a scattered-picture wallpaper, with a quick preview and a
' full generation run. Choices flow from the controls into the shared Settings object through
' UpdateSettings. Generate then builds the background with CreateBackground and either draws a
' preview at once or starts a BackgroundGenerator held in backgen. Every path that starts,
' refreshes or cancels stops and clears the old backgen first, so at most one generator is kept.
' UpdateUI does the reverse, copying Settings into the controls, and closing writes Settings to
' settingsFile.
Imports System.IO
Public Class Form1

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Both styles together make the form paint through an off-screen buffer and skip a
        ' separate erase step, which limits flicker while previews redraw.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The order matters: UpdateUI loads saved Settings into the controls before Generate calls
        ' UpdateSettings, which reads those controls back. Without it, the first preview would use
        ' the designer defaults. LoadBackgrounds must also precede Generate so imgNames is filled
        ' for tile mode.
        UpdateUI()
        LoadBackgrounds()
        Generate(True)
        StartImageCacher()
        Me.WindowState = FormWindowState.Maximized
    End Sub

    ''' <summary>
    ''' imglist holds the 48x48 thumbnails shown in listBackground, and imgNames holds each
    ''' thumbnail's full tile path at the same index.
    ''' </summary>
    Private imglist As ImageList
    Private imgNames As ArrayList
    Sub LoadBackgrounds()
        Try
            ' GetFiles throws if the tiles folder is missing; the outer Catch then leaves imglist
            ' and imgNames as Nothing and the list empty.
            Dim files() As String = System.IO.Directory.GetFiles( _
                Module1.appLocation & "res" & System.IO.Path.DirectorySeparatorChar & "tiles" & System.IO.Path.DirectorySeparatorChar, "*.jpg")
            imglist = New ImageList
            imgNames = New ArrayList
            imglist.ImageSize = New Size(48, 48)
            imglist.ColorDepth = ColorDepth.Depth24Bit
            Dim i As Integer
            For i = 0 To files.Length - 1
                Try
                    ' If a file fails to load, the exception skips both the list item and the
                    ' name. ListView item indices therefore stay aligned with imgNames, which
                    ' UpdateSettings relies on.
                    ' A copy, so that the tile file is not kept open.
                    Using tile As Image = Image.FromFile(files(i))
                        ' The ImageList scales every added image to the 48x48, 24-bit format set
                        ' above.
                        imglist.Images.Add(New Bitmap(tile))
                    End Using
                    ' The saved tile starts selected, so the first preview keeps it.
                    listBackground.Items.Add("", imglist.Images.Count - 1).Selected = (files(i) = Settings.BackgroundTile)
                    imgNames.Add(files(i))
                Catch ex As Exception
                    'this might not be an image. 
                End Try
            Next
            Me.listBackground.LargeImageList = imglist
            listBackground.View = View.LargeIcon
        Catch ex As Exception
            'no image files.
        End Try
    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The shared flag is raised before the automatic updates and the save run, so it is
        ' already true while they execute.
        FormIsClosing = True
        Settings.RunAutomaticUpdates()
        If Not IO.Directory.Exists(UserFolder) Then IO.Directory.CreateDirectory(UserFolder)
        Settings.SerializeSettings(Module1.settingsFile)
    End Sub

    Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate.Click
        ' The caption doubles as the button's state. "Generate" starts a full run and flips both
        ' buttons to "Cancel"; "Cancel" stops and drops backgen and flips both back. Refresh
        ' repaints the captions at once, because Generate(False) runs on the UI thread before the
        ' message loop gets a chance to paint.
        Dim clicked As Button = CType(sender, Button)
        If clicked.Text = "Generate" Then
            btnGenerate.Text = "Cancel"
            btnGenerate2.Text = "Cancel"
            btnGenerate.Refresh()
            btnGenerate2.Refresh()
            Generate(False)
        ElseIf clicked.Text = "Cancel" Then
            btnGenerate.Text = "Generate"
            btnGenerate2.Text = "Generate"
            btnGenerate.Refresh()
            btnGenerate2.Refresh()
            If Not backgen Is Nothing Then
                If backgen.IsRunning Then
                    backgen.StopRunning()
                End If
                backgen = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as btnGenerate_Click, for the twin button shown while the settings panel is
    ''' hidden; both captions are changed together so the two buttons stay in step.
    ''' </summary>
    Private Sub btnGenerate2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenerate2.Click
        Dim clicked As Button = CType(sender, Button)
        If clicked.Text = "Generate" Then
            btnGenerate.Text = "Cancel"
            btnGenerate2.Text = "Cancel"
            btnGenerate.Refresh()
            btnGenerate2.Refresh()
            Generate(False)
        ElseIf clicked.Text = "Cancel" Then
            btnGenerate.Text = "Generate"
            btnGenerate2.Text = "Generate"
            btnGenerate.Refresh()
            btnGenerate2.Refresh()
            If Not backgen Is Nothing Then
                If backgen.IsRunning Then
                    backgen.StopRunning()
                End If
                backgen = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' A running generator is stopped before the preview so a full run does not keep going behind
    ''' the new preview; Generate(True) also resets both captions to "Generate".
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        If Not backgen Is Nothing Then
            If backgen.IsRunning Then
                backgen.StopRunning()
            End If
            backgen = Nothing
        End If
        Generate(True)
    End Sub

    ''' <summary>
    ''' Twin of btnRefresh_Click for the compact controls shown when the settings panel is hidden.
    ''' </summary>
    Private Sub btnRefresh2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh2.Click
        If Not backgen Is Nothing Then
            If backgen.IsRunning Then
                backgen.StopRunning()
            End If
            backgen = Nothing
        End If
        Generate(True)
    End Sub


    ''' <summary>
    ''' With isPreview True the preview is drawn synchronously into OutPutFile; with False the work
    ''' is handed to a new BackgroundGenerator. UpdateSettings always sets Layout to Scattered, so
    ''' the single Case is the only branch reached.
    ''' </summary>
    Sub Generate(ByVal isPreview As Boolean)

        If isPreview Then
            lblStatus.Text = "Creating preview..."
            btnGenerate.Text = "Generate"
            Me.btnGenerate2.Text = "Generate"
        Else
            lblStatus.Text = "Generating background..."
        End If

        lblStatus.Refresh()
        ' Must run before CreateBackground so the background reflects the current colour, tile or
        ' photo choice.
        UpdateSettings()

        Dim bmpBack As Image = CreateBackground()
        Select Case Settings.Layout
            Case SettingsInfo.LayoutStyle.Scattered

                If isPreview Then
                    If Not backgen Is Nothing Then
                        If backgen.IsRunning Then
                            backgen.StopRunning()
                        End If
                        backgen = Nothing
                        btnGenerate.Text = "Generate"
                        Me.btnGenerate2.Text = "Generate"
                        btnGenerate.Refresh()
                        btnGenerate2.Refresh()
                    End If
                    ' Locations are recomputed into the shared PictureLocations on every preview,
                    ' so each refresh lays the pictures out afresh.
                    PictureLocations = GetScatteredLocations()
                    DrawImagesScatteredPreview(OutPutFile, bmpBack)
                Else

                    If Not backgen Is Nothing Then
                        If backgen.IsRunning Then
                            backgen.StopRunning()
                        End If
                        backgen = Nothing
                    End If
                    ' The earlier generator has already been stopped and released just above, so
                    ' backgen only ever holds the newest one.
                    backgen = New BackgroundGenerator(OutPutFile, bmpBack)
                    backgen.StartRunning()

                End If
        End Select
        ' For a full run this clears the status as soon as the generator has been started, not
        ' when it finishes.
        lblStatus.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the controls into Settings. If no background radio button is checked, Background
    ''' keeps its old value. BackgroundPhoto is not set here; btnBackPic_Click sets it. In tile mode
    ''' the selected list index maps straight into imgNames because LoadBackgrounds adds items and
    ''' names in step, and with no selection the first tile is used.
    ''' </summary>
    Sub UpdateSettings()
        With Settings
            .PictureCount = Me.trkCount.Value
            .ArtworkSize = Me.trkSize.Value
            .Layout = SettingsInfo.LayoutStyle.Scattered
            If Me.radBackColor.Checked = True Then
                .Background = SettingsInfo.BackgroundType.Color
                ' Only R, G and B are stored; UpdateUI rebuilds an opaque colour from them with
                ' Color.FromArgb.
                .BackgroundColor = New SettingsInfo.ColorRGB( _
                    Me.picColor.BackColor.R, Me.picColor.BackColor.G, Me.picColor.BackColor.B)
            ElseIf Me.radBackTile.Checked = True Then
                .Background = SettingsInfo.BackgroundType.Tile
                If Me.listBackground.SelectedIndices.Count = 0 Then
                    .BackgroundTile = CStr(imgNames(0))
                Else
                    .BackgroundTile = CStr(imgNames(Me.listBackground.SelectedIndices(0)))
                End If
            ElseIf Me.radBackPic.Checked = True Then
                .Background = SettingsInfo.BackgroundType.Photo
            End If
            .IncludeSubfolders = Me.chkIncludeSubfolders.Checked
        End With
    End Sub

    ''' <summary>
    ''' Any failure to launch the link is swallowed so the form keeps running.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.dordebex.com")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' One-shot: the timer stops itself after its first tick, clearing the status once.
    ''' </summary>
    Private Sub TimerClear_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerClear.Tick
        lblStatus.Text = ""
        lblStatus.Refresh()
        Me.TimerClear.Stop()
    End Sub

    ''' <summary>
    ''' Colour mode is selected before the dialog opens; cancelling leaves the old colour and draws
    ''' no new preview.
    ''' </summary>
    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        If Not Me.radBackColor.Checked Then
            Me.radBackColor.Checked = True
        End If
        If Me.ColorDialog1.ShowDialog = DialogResult.OK Then
            Me.picColor.BackColor = Me.ColorDialog1.Color
            Generate(True)
        End If
    End Sub

    ''' <summary>
    ''' Only switches to tile mode; the preview for the clicked tile comes from
    ''' listBackground_MouseUp.
    ''' </summary>
    Private Sub listBackground_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles listBackground.Click
        If Not Me.radBackTile.Checked Then
            Me.radBackTile.Checked = True
        End If
    End Sub

    Private Sub picColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picColor.Click
        If Not Me.radBackColor.Checked Then
            Me.radBackColor.Checked = True
        End If
        Generate(True)
    End Sub

    ''' <summary>
    ''' Photo mode is set and a preview drawn even if the dialog is cancelled, in which case the
    ''' previous BackgroundPhoto, if any, is used.
    ''' </summary>
    Private Sub btnBackPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackPic.Click
        Me.radBackPic.Checked = True
        Settings.Background = SettingsInfo.BackgroundType.Photo
        With Me.ofd1
            .Filter = "Pictures (*.jpg)|*.jpg"
            .Title = "Please choose a background picture"
            If .ShowDialog = DialogResult.OK Then
                If File.Exists(.FileName) Then
                    Settings.BackgroundPhoto = .FileName
                    Me.txtBackPic.Text = Path.GetFileName(Settings.BackgroundPhoto)
                End If
            End If
        End With
        Generate(True)

    End Sub

    ''' <summary>
    ''' CheckedChanged fires on both checking and unchecking, so the first tile is selected either
    ''' way. During Form1_Load, UpdateUI sets this button before LoadBackgrounds has filled the
    ''' list, so Items(0) throws and is swallowed, and the saved tile selection made in
    ''' LoadBackgrounds survives.
    ''' </summary>
    Private Sub radBackTile_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radBackTile.CheckedChanged
        Try
            Me.listBackground.Items(0).Selected = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies Settings into the controls and clamps PictureCount to the number of .jpg files found
    ''' under PhotoPath.
    ''' </summary>
    Public Sub UpdateUI()
        With Settings
            ' The trailing separator makes the displayed folder relative to the Personal folder.
            Dim removeme As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & System.IO.Path.DirectorySeparatorChar
            Me.txtFolder.Text = Replace(.PhotoPath, removeme, "")
            Me.chkIncludeSubfolders.Checked = Settings.IncludeSubfolders
            If Directory.Exists(Settings.PhotoPath) Then
                Try
                    Dim pics() As String
                    ' For example, a folder with 12 pictures shows "(12)", lowers a PictureCount
                    ' of 20 to 12 and caps the count slider at 12.
                    pics = GetFiles(Settings.PhotoPath, Settings.IncludeSubfolders, "*.jpg")
                    Me.lblMaxCount.Text = "(" & pics.Length & ")"
                    If .PictureCount > pics.Length Then
                        .PictureCount = pics.Length
                    End If
                    trkCount.Maximum = pics.Length
                Catch ex As Exception
                    Me.lblMaxCount.Text = ""
                End Try
            End If
            ' A TrackBar rejects values outside Minimum..Maximum, hence the clamp. If PhotoPath
            ' does not exist, Maximum keeps its previous value. A count of 0 falls back to
            ' Minimum.
            If .PictureCount > Me.trkCount.Maximum Then
                Me.trkCount.Value = Me.trkCount.Maximum
            ElseIf .PictureCount = 0 Then
                Me.trkCount.Value = Me.trkCount.Minimum
            Else
                Me.trkCount.Value = .PictureCount
            End If
            Me.trkSize.Value = .ArtworkSize
            If Me.trkCount.Value = 1 Then
                Me.lblCount.Text = CStr(Me.trkCount.Value) & " picture"
            Else
                Me.lblCount.Text = CStr(Me.trkCount.Value) & " pictures"
            End If
            Me.lblSize.Text = CStr(Me.trkSize.Value) & " pixels"

            Me.picColor.BackColor = Color.FromArgb( _
                                .BackgroundColor.R, _
                                .BackgroundColor.G, _
                                .BackgroundColor.B)

            ' All three buttons are set explicitly. Each change raises CheckedChanged, which for
            ' radBackTile selects the first tile.
            Select Case .Background
                Case SettingsInfo.BackgroundType.Color
                    Me.radBackColor.Checked = True
                    Me.radBackTile.Checked = False
                    Me.radBackPic.Checked = False
                Case SettingsInfo.BackgroundType.Tile
                    Me.radBackColor.Checked = False
                    Me.radBackTile.Checked = True
                    Me.radBackPic.Checked = False
                Case SettingsInfo.BackgroundType.Photo
                    Me.radBackColor.Checked = False
                    Me.radBackTile.Checked = False
                    Me.radBackPic.Checked = True
                    Me.txtBackPic.Text = Path.GetFileName(.BackgroundPhoto)
            End Select


        End With


    End Sub

    ''' <summary>
    ''' Only the label updates while dragging; the preview is regenerated on release in
    ''' trkCount_MouseUp, so a drag does not redraw at every step.
    ''' </summary>
    Private Sub trkCount_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkCount.Scroll
        If Me.trkCount.Value = 1 Then
            Me.lblCount.Text = CStr(Me.trkCount.Value) & " picture"
        Else
            Me.lblCount.Text = CStr(Me.trkCount.Value) & " pictures"
        End If
        lblCount.Refresh()
    End Sub

    Private Sub trkSize_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkSize.Scroll
        Me.lblSize.Text = CStr(Me.trkSize.Value) & " pixels"
        lblSize.Refresh()
    End Sub

    Private Sub btnFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFolder.Click
        If Me.fld.ShowDialog = DialogResult.OK Then
            ' A trailing separator is appended, matching the form of the path the other folder
            ' code builds.
            Settings.PhotoPath = Me.fld.SelectedPath & System.IO.Path.DirectorySeparatorChar
            Dim removeme As String = System.IO.Path.GetDirectoryName(CStr(Environment.SpecialFolder.Personal))
            Me.txtFolder.Text = Replace(Settings.PhotoPath, removeme, "")
            Try
                ' UpdateUI recounts the pictures in the new folder and StartImageCacher restarts
                ' caching for it; a failure in either only blanks the count label.
                UpdateUI()
                StartImageCacher()
            Catch ex As Exception
                Me.lblMaxCount.Text = ""

            End Try
        End If
        Me.txtFolder.Focus()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        sfd.Filter = "Jpeg Image (*.jpg)|*.jpg"
        sfd.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        If sfd.ShowDialog = DialogResult.OK Then
            Try
                ' The saved file is the .jpg beside OutPutFile, for example "wall.bmp" becomes
                ' "wall.jpg". If that .jpg does not exist, nothing is copied and no message is
                ' shown.
                Dim jpg As String = Replace(OutPutFile, ".bmp", ".jpg")
                If File.Exists(jpg) Then
                    File.Copy(jpg, sfd.FileName, True)
                End If
            Catch ex As Exception
                MsgBox("There was an error saving the file.")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Hiding the settings panel brings up the compact generate, refresh and pb2 controls;
    ''' btnShowSettings_Click reverses exactly these four changes.
    ''' </summary>
    Private Sub btnHideSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHideSettings.Click
        Me.Panel1.Visible = False
        Me.btnShowSettings.Visible = True
        Me.btnGenerate2.Visible = True
        Me.btnRefresh2.Visible = True
        Me.pb2.Visible = True

    End Sub

    Private Sub btnShowSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowSettings.Click
        Me.Panel1.Visible = True
        Me.btnShowSettings.Visible = False
        Me.btnGenerate2.Visible = False
        Me.btnRefresh2.Visible = False
        Me.pb2.Visible = False

    End Sub

    Private Sub btnGenerate_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenerate.MouseEnter
        Dim ctl As Control = CType(sender, Control)
        ToolTip1.SetToolTip(ctl, "Create your wallpaper and set as desktop")
    End Sub

    Private Sub btnSave_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.MouseEnter
        Dim ctl As Control = CType(sender, Control)
        ToolTip1.SetToolTip(ctl, "Save your generated wallpaper as a jpeg")
    End Sub


    ''' <summary>
    ''' Each of these MouseUp handlers redraws the preview once the user releases the control.
    ''' </summary>
    Private Sub trkCount_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trkCount.MouseUp
        Generate(True)
    End Sub

    Private Sub trkSize_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trkSize.MouseUp
        Generate(True)
    End Sub

    Private Sub radBackColor_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radBackColor.MouseUp
        Generate(True)
    End Sub

    Private Sub radBackTile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radBackTile.MouseUp
        Generate(True)
    End Sub

    Private Sub listBackground_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles listBackground.MouseUp
        Generate(True)
    End Sub

    ''' <summary>
    ''' A photo preview is drawn only once a photo has been chosen, shown by a non-empty txtBackPic.
    ''' </summary>
    Private Sub radBackPic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles radBackPic.MouseUp
        If Me.txtBackPic.Text <> "" Then
            Generate(True)
        End If
    End Sub

    ''' <summary>
    ''' Settings is updated directly so that UpdateUI recounts pictures with the new subfolder
    ''' choice; no preview is regenerated here.
    ''' </summary>
    Private Sub chkIncludeSubfolders_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkIncludeSubfolders.MouseUp
        Settings.IncludeSubfolders = Me.chkIncludeSubfolders.Checked
        UpdateUI()
    End Sub

    ''' <summary>
    ''' The help form is shown modally, and any error opening it is swallowed.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Dim frm As frmStartup
            frm = New frmStartup
            frm.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnTimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTimer.Click
        StartTimer()
    End Sub

    ''' <summary>
    ''' As with LinkLabel1, a failure to launch the link is swallowed.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Try
            System.Diagnostics.Process.Start("https://www.paypal.com/xclick/business=support@jalvevio.com&item_name=Photo%20Stacker%20Donation%20(dordebex.com)")
        Catch ex As Exception

        End Try
    End Sub
End Class
