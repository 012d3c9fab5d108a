' Converts a System.Drawing bitmap to a WPF BitmapImage by encoding it as BMP into memory and
' decoding it back.
Imports System.Drawing

Namespace Tao_Thep
Module Extras
    Public Function ToImageSource(bitmap As Bitmap) As System.Windows.Media.Imaging.BitmapImage
        Dim img As System.Windows.Media.Imaging.BitmapImage
        Using ms As New System.IO.MemoryStream
            bitmap.Save(ms, Imaging.ImageFormat.Bmp)
            ' Rewind so the decoder reads from the first byte.
            ms.Position = 0
            img = New System.Windows.Media.Imaging.BitmapImage
            img.BeginInit()
            img.StreamSource = ms
            ' OnLoad reads all pixels at EndInit, so the image stays usable after the stream is
            ' disposed.
            img.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
            img.EndInit()
            Return img
        End Using
    End Function
End Module
End Namespace
