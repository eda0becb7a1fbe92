Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports ExcelImageConv.Model
Imports ExcelImageConv.Model.Canvas
Imports ExcelImageConv.Model.SpecialException
Imports Xunit

''' <summary>
''' These tests check picture-to-picture conversion, its refusals and that a refused or cancelled
''' conversion writes no file.
''' </summary>
Public Class PictureModelTests

    <Fact>
    Public Async Function PictureToPicture() As Task
        Dim folder As String = NewFolder()
        Dim source As String = DrawPicture(Path.Combine(folder, "from.png"), 7, 5, ImageFormat.Png)
        Dim target As String = Path.Combine(folder, "to.bmp")
        ' Every progress value is collected, but only the last one is checked, and it must be 100.
        Dim reports As New List(Of Integer)()

        Using model As New PictureModel(source, target, 20, 20)
            Assert.True(Await model.InitializeAndCheckSize())
            ' The 7 by 5 picture has 35 pixels, which must pass the pixel-count check without
            ' asking.
            Assert.True(model.CheckPixelCount())
            Await ConvertInOrder(model, Sub(p) reports.Add(p.ProgressValue), CancellationToken.None)
        End Using

        Assert.Equal(100, reports.Last())
        AssertPicture(target, 7, 5)
    End Function

    <Fact>
    Public Async Function ConvertOntoAReadPictureSavesOverItsFile() As Task
        Dim folder As String = NewFolder()
        Dim source As String = DrawPicture(Path.Combine(folder, "from.png"), 4, 3, ImageFormat.Png)
        Dim target As String = Path.Combine(folder, "to.bmp")
        ' The target already exists as a blank 4 by 3 bitmap before the conversion runs.
        Using blank As New Bitmap(4, 3, PixelFormat.Format24bppRgb)
            blank.Save(target, ImageFormat.Bmp)
        End Using

        ' The test bypasses PictureModel. toCanvas reads the target first and then converts from
        ' fromCanvas, and afterwards the same file is expected to hold the drawn picture.
        Using fromCanvas As New BmpCamvas(), toCanvas As New BmpCamvas()
            fromCanvas.ReadFile(source)
            toCanvas.ReadFile(target)
            Await toCanvas.Convert(Nothing, CancellationToken.None, New SynchronizationContext(), fromCanvas)
        End Using

        AssertPicture(target, 4, 3)
    End Function

    <Fact>
    Public Async Function UnknownTargetExtensionIsRefusedAndWritesNothing() As Task
        Dim folder As String = NewFolder()
        Dim source As String = DrawPicture(Path.Combine(folder, "from.png"), 3, 3, ImageFormat.Png)
        ' The ".txt" target still passes the size check. The refusal comes from the conversion,
        ' and no file may be created.
        Dim target As String = Path.Combine(folder, "to.txt")

        Using model As New PictureModel(source, target, 20, 20)
            Assert.True(Await model.InitializeAndCheckSize())
            Await Assert.ThrowsAsync(Of MessageShowException)(Function() ConvertInOrder(model, Nothing, CancellationToken.None))
        End Using

        Assert.False(File.Exists(target))
    End Function

    <Fact>
    Public Async Function CancelledConvertSavesNothing() As Task
        Dim folder As String = NewFolder()
        Dim source As String = DrawPicture(Path.Combine(folder, "from.png"), 3, 3, ImageFormat.Png)
        Dim target As String = Path.Combine(folder, "to.png")

        Using model As New PictureModel(source, target, 20, 20)
            Assert.True(Await model.InitializeAndCheckSize())
            ' The token is already cancelled. ThrowsAnyAsync also accepts derived types such as
            ' TaskCanceledException.
            Await Assert.ThrowsAnyAsync(Of OperationCanceledException)(Function() ConvertInOrder(model, Nothing, New CancellationToken(True)))
        End Using

        Assert.False(File.Exists(target))
    End Function

    <Fact>
    Public Async Function PictureWiderThanASheetIsNotConverted() As Task
        Dim folder As String = NewFolder()
        ' 16385 columns is one more than an Excel sheet holds. This is refused by a False return,
        ' not an exception.
        Dim source As String = DrawPicture(Path.Combine(folder, "from.png"), 16385, 1, ImageFormat.Png)
        Dim target As String = Path.Combine(folder, "to.png")

        Using model As New PictureModel(source, target, 20, 20)
            Assert.False(Await model.InitializeAndCheckSize())
        End Using

        Assert.False(File.Exists(target))
    End Function

    <Fact>
    Public Async Function PixelCountOverTheLimitNeedsConsent() As Task
        Dim folder As String = NewFolder()
        ' 251 by 250 makes 62,750 pixels. CheckPixelCount must return False, which in
        ' ExcelConverttoCell leads to the question box.
        Dim source As String = DrawPicture(Path.Combine(folder, "from.png"), 251, 250, ImageFormat.Png)

        Using model As New PictureModel(source, Path.Combine(folder, "to.png"), 20, 20)
            Assert.True(Await model.InitializeAndCheckSize())
            Assert.False(model.CheckPixelCount())
        End Using
    End Function

    <Fact>
    Public Async Function IndexedColourSourceIsRefusedWithItsDepth() As Task
        Dim folder As String = NewFolder()
        ' The GIF source holds indexed colour. The refusal's message must name its depth, which
        ' the test checks by the digit 8.
        Dim source As String = DrawPicture(Path.Combine(folder, "from.gif"), 4, 4, ImageFormat.Gif)

        Using model As New PictureModel(source, Path.Combine(folder, "to.png"), 20, 20)
            Dim refused = Await Assert.ThrowsAsync(Of MessageShowException)(Function() model.InitializeAndCheckSize())
            Assert.Contains("8", refused.Message)
        End Using
    End Function
End Class
