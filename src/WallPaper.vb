''' <summary>
''' Sets the desktop wallpaper.
''' </summary>
Public Class WallPaper
    Private Const SPI_SETDESKWALLPAPER As Integer = 20
    Private Const SPIF_UPDATEINIFILE As Integer = 1
    Private Const SPIF_SENDWININICHANGE As Integer = 2

    Private Declare Auto Function SystemParametersInfo Lib "user32.dll" (uAction As Integer, uParam As Integer, lpvParam As String, fuWinIni As Integer) As Integer

    ''' <summary>
    ''' Writes the image into the user profile and tells every window; True when it is set.
    ''' </summary>
    Public Function SetNew(ByVal path As String) As Boolean
        Return SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, path, SPIF_UPDATEINIFILE Or SPIF_SENDWININICHANGE) <> 0
    End Function
End Class
