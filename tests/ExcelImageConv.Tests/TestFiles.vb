Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports ExcelImageConv.Model
Imports Xunit

''' <summary>
''' Pictures drawn for the tests, a folder for each test, and a Convert that reports in order.
''' </summary>
Friend Module TestFiles

    Friend Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "ExcelImageConvTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Colours that differ in each channel from pixel to pixel.
    ''' </summary>
    Friend Function PixelColor(y As Integer, x As Integer) As Color
        Return Color.FromArgb((x * 37 + y * 11) Mod 256, (y * 53) Mod 256, (x * 7 + 100) Mod 256)
    End Function

    Friend Function DrawPicture(filePath As String, width As Integer, height As Integer, format As ImageFormat) As String
        Using bmp As New Bitmap(width, height, PixelFormat.Format24bppRgb)
            For y As Integer = 0 To height - 1
                For x As Integer = 0 To width - 1
                    bmp.SetPixel(x, y, PixelColor(y, x))
                Next
            Next
            bmp.Save(filePath, format)
        End Using
        Return filePath
    End Function

    ''' <summary>
    ''' The saved picture has the size given and the pixels of PixelColor, or of expected where given.
    ''' </summary>
    Friend Sub AssertPicture(filePath As String, width As Integer, height As Integer, Optional expected As Func(Of Integer, Integer, Color) = Nothing)
        If expected Is Nothing Then
            expected = AddressOf PixelColor
        End If
        Using saved As New Bitmap(filePath)
            Assert.Equal(New Size(width, height), saved.Size)
            For y As Integer = 0 To height - 1
                For x As Integer = 0 To width - 1
                    Assert.Equal(expected(y, x).ToArgb(), saved.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Convert under a context that runs each progress report at once, in order, as the window's
    ''' dispatcher does.
    ''' </summary>
    Friend Function ConvertInOrder(model As PictureModel, progress As PictureModel.CallbackProgress, token As CancellationToken) As Task
        Dim previous As SynchronizationContext = SynchronizationContext.Current
        SynchronizationContext.SetSynchronizationContext(New InlineContext())
        Try
            Return model.Convert(progress, token)
        Finally
            SynchronizationContext.SetSynchronizationContext(previous)
        End Try
    End Function

    Private Class InlineContext
        Inherits SynchronizationContext

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            d(state)
        End Sub
    End Class
End Module
