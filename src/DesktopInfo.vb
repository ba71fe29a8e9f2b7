' Sets the desktop wallpaper to an image file by calling the Windows SystemParametersInfo function
' in user32.dll, and keeps a table of that function's action codes and update flags. SetWallpaper
' is the entry point. It passes the file path to the native call and shows any managed exception
' in a message box.
Imports System.Runtime.InteropServices


Public Class DesktopInfo

    Private Const SPI_GETBEEP As Integer = 1
    Private Const SPI_SETBEEP As Integer = 2
    Private Const SPI_GETMOUSE As Integer = 3
    Private Const SPI_SETMOUSE As Integer = 4
    Private Const SPI_GETBORDER As Integer = 5
    Private Const SPI_SETBORDER As Integer = 6
    Private Const SPI_GETKEYBOARDSPEED As Integer = 10
    Private Const SPI_SETKEYBOARDSPEED As Integer = 11
    Private Const SPI_LANGDRIVER As Integer = 12
    Private Const SPI_ICONHORIZONTALSPACING As Integer = 13
    Private Const SPI_GETSCREENSAVETIMEOUT As Integer = 14
    Private Const SPI_SETSCREENSAVETIMEOUT As Integer = 15
    Private Const SPI_GETSCREENSAVEACTIVE As Integer = 16
    Private Const SPI_SETSCREENSAVEACTIVE As Integer = 17
    Private Const SPI_GETGRIDGRANULARITY As Integer = 18
    Private Const SPI_SETGRIDGRANULARITY As Integer = 19
    Private Const SPI_SETDESKWALLPAPER As Integer = 20
    Private Const SPI_SETDESKPATTERN As Integer = 21
    Private Const SPI_GETKEYBOARDDELAY As Integer = 22
    Private Const SPI_SETKEYBOARDDELAY As Integer = 23
    Private Const SPI_ICONVERTICALSPACING As Integer = 24
    Private Const SPI_GETICONTITLEWRAP As Integer = 25
    Private Const SPI_SETICONTITLEWRAP As Integer = 26
    Private Const SPI_GETMENUDROPALIGNMENT As Integer = 27
    Private Const SPI_SETMENUDROPALIGNMENT As Integer = 28
    Private Const SPI_SETDOUBLECLKWIDTH As Integer = 29
    Private Const SPI_SETDOUBLECLKHEIGHT As Integer = 30
    Private Const SPI_GETICONTITLELOGFONT As Integer = 31
    Private Const SPI_SETDOUBLECLICKTIME As Integer = 32
    Private Const SPI_SETMOUSEBUTTONSWAP As Integer = 33
    Private Const SPI_SETICONTITLELOGFONT As Integer = 34
    Private Const SPI_GETFASTTASKSWITCH As Integer = 35
    Private Const SPI_SETFASTTASKSWITCH As Integer = 36

    ''' <summary>
    ''' These flags are combined with Or. A value of 1 writes the new setting to the user profile so
    ''' it survives a restart, and 2 broadcasts the change so open windows redraw, which makes 3
    ''' together.
    ''' </summary>
    Private Const SPIF_UPDATEINIFILE As Integer = 1
    Private Const SPIF_SENDWININICHANGE As Integer = 2

    ''' <summary>
    ''' Auto lets the runtime pick the ANSI or Unicode entry point and marshal the path string to
    ''' match.
    ''' </summary>
    Private Declare Auto Function SystemParametersInfo Lib "user32.dll" (ByVal uAction As _
        Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal _
        fuWinIni As Integer) As Integer

    Sub SetWallpaper(ByVal imgFile As String)
        Try
            ' Action 20 sets the wallpaper. Its uParam is 0, and the image path goes in lpvParam.
            SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, imgFile, SPIF_SENDWININICHANGE Or SPIF_UPDATEINIFILE)
        Catch e As Exception
            MessageBox.Show(e.ToString)
        End Try
    End Sub
End Class
