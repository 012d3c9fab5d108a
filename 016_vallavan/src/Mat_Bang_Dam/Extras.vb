Namespace Mat_Bang_Dam
Module Extras
    'Converts an Image to an ImageSource for use in XAML.
    Function ToImageSource(bitmap As System.Drawing.Bitmap) As System.Windows.Media.Imaging.BitmapImage
        Using memory As New System.IO.MemoryStream()
            'Save the GDI+ Bitmap to the MemoryStream in BMP format.
            bitmap.Save(memory, System.Drawing.Imaging.ImageFormat.Bmp)
            'Reset the MemoryStream to the beginning.
            memory.Position = 0
            'Create a new BitmapImage.
            Dim bmpImage As New System.Windows.Media.Imaging.BitmapImage()
            'Start initialization of the BitmapImage.
            bmpImage.BeginInit()
            'Set the source to the MemoryStream.
            bmpImage.StreamSource = memory
            'Load the image fully into memory.
            bmpImage.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
            'Complete initialization of the BitmapImage.
            bmpImage.EndInit()
            ' OnLoad decodes the stream inside EndInit, so the image stays valid after Using
            ' disposes the stream.
            Return bmpImage
        End Using
    End Function
End Module
End Namespace
