' Converts a GDI+ Bitmap into a WPF BitmapImage by writing it as BMP into a memory stream,
' rewinding that stream and decoding the image from it.
Imports System.Drawing
Imports System.Drawing.bitmap
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Media.Imaging

Namespace  Tao_Thep
Module Extras
    
    <System.Runtime.CompilerServices.Extension> _
    Public Function ToImageSource(ByVal bitmap As Bitmap) As BitmapImage
        Using stream As New MemoryStream()
            bitmap.Save(stream, ImageFormat.Bmp)
            stream.Position = 0
            Dim img As New BitmapImage()
            img.BeginInit()
            img.StreamSource = stream
            ' OnLoad makes EndInit read every pixel at once, so the image stays usable after the
            ' Using block disposes the stream.
            img.CacheOption = BitmapCacheOption.OnLoad
            img.EndInit()
            Return img
        End Using
    End Function
End Module
End Namespace
