' Downloads an image from a fixed web address, saves it as PictureOfTheDay.jpg in the working
' directory, then sets that file as the desktop wallpaper.
Imports System.Runtime.InteropServices
Imports System.Net
Imports System.IO

Module Module1

    'Đây là các hằng số từ windows
    Private Const SPI_SETDESKWALLPAPER = 20
    Private Const SPIF_UPDATEINIFILE = 1
    Private Const SPIF_SENDWININICHANGE = 2

    Private Declare Auto Function SystemParametersInfo Lib "user32.dll" (ByVal uAction As Integer, ByVal uParam As Integer, ByVal lpvParam As String, ByVal fuWinIni As Integer) As Integer
    Private Declare Function URLDownloadToFile Lib "urlmon" Alias "URLDownloadToFileA" (ByVal pCaller As Long, ByVal szURL As String, ByVal szFileName As String, ByVal dwReserved As Long, ByVal lpfnCB As Long) As Long
    Sub Main()
        'Tải file từ server và lưu với tên PictureOfTheDay
        Dim address As String = "http://pictures.example/PictureOfTheDay/"
        Dim req As WebRequest = WebRequest.Create(address)
        Dim resp As HttpWebResponse = req.GetResponse()
        Dim s As Stream = resp.GetResponseStream()
        Dim buf As New MemoryStream()
        ' The whole body is buffered in memory so the response can be closed before the file is
        ' written.
        s.CopyTo(buf)
        resp.Close()
        ' File.Create replaces any existing file of the same name.
        Using wrt As Stream = File.Create("PictureOfTheDay.jpg")
            buf.WriteTo(wrt)
        End Using
        ' The full path is passed because the relative name depends on the working directory, and
        ' the flags persist the setting and broadcast the change.
        SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, Path.GetFullPath("PictureOfTheDay.jpg"), SPIF_SENDWININICHANGE Or _
                             SPIF_UPDATEINIFILE)
    End Sub

End Module
