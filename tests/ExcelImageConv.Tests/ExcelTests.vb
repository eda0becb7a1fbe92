Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Threading
Imports ClosedXML.Excel
Imports ExcelImageConv.Model
Imports ExcelImageConv.Model.SpecialException
Imports ExcelImageConv.Util
Imports Xunit

''' <summary>
''' These tests convert pictures to workbooks and back, then read the results with ClosedXML.
''' </summary>
Public Class ExcelTests

    <Fact>
    Public Async Function PictureToWorkbook() As Task
        Dim folder As String = NewFolder()
        Dim source As String = DrawPicture(Path.Combine(folder, "from.png"), 30, 3, ImageFormat.Png)
        Dim target As String = Path.Combine(folder, "to.xlsx")

        ' The cell width is 20 and the cell height is 40. The checks below expect each row to be
        ' 30 high and column 28 to be 1.2 wide, compared to 3 decimals.
        Using model As New PictureModel(source, target, 20, 40)
            Assert.True(Await model.InitializeAndCheckSize())
            Await ConvertInOrder(model, Nothing, CancellationToken.None)
        End Using

        Using book As New XLWorkbook(target)
            Dim sheet As IXLWorksheet = book.Worksheet(1)
            For y As Integer = 0 To 2
                Assert.Equal(30.0, sheet.Row(y + 1).Height, 3)
                For x As Integer = 0 To 29
                    Dim fill As IXLFill = sheet.Cell(y + 1, x + 1).Style.Fill
                    Assert.Equal(XLFillPatternValues.Solid, fill.PatternType)
                    ' Every cell of the 30 by 3 grid must have a solid fill equal, as ARGB, to the
                    ' pixel at the same row and column.
                    Assert.Equal(PixelColor(y, x).ToArgb(), fill.BackgroundColor.Color.ToArgb())
                Next
            Next
            Assert.Equal(1.2, sheet.Column(28).Width, 3)
            ' Column 31 is one past the picture's width and must stay without fill, so nothing is
            ' written beyond the picture.
            Assert.True(sheet.Cell(1, 31).Style.Fill.PatternType = XLFillPatternValues.None)
        End Using
    End Function

    <Fact>
    Public Async Function RepeatedColoursFillEveryCellOfTheirList() As Task
        Dim folder As String = NewFolder()
        Dim source As String = Path.Combine(folder, "from.png")
        Using bmp As New Bitmap(4, 2, PixelFormat.Format24bppRgb)
            For y As Integer = 0 To 1
                For x As Integer = 0 To 3
                    ' The pixels form a checkerboard, so each colour falls on four cells that do
                    ' not touch. Red sits at x,y (0,0), (2,0), (1,1) and (3,1), which are cells
                    ' A1, C1, B2 and D2.
                    bmp.SetPixel(x, y, If((x + y) Mod 2 = 0, Color.Red, Color.Blue))
                Next
            Next
            bmp.Save(source, ImageFormat.Png)
        End Using
        Dim target As String = Path.Combine(folder, "to.xlsx")

        Using model As New PictureModel(source, target, 20, 20)
            Assert.True(Await model.InitializeAndCheckSize())
            Await ConvertInOrder(model, Nothing, CancellationToken.None)
        End Using

        Using book As New XLWorkbook(target)
            For y As Integer = 0 To 1
                For x As Integer = 0 To 3
                    Dim expected As Color = If((x + y) Mod 2 = 0, Color.Red, Color.Blue)
                    ' Every cell is checked, so a colour written to only part of its cells fails
                    ' here.
                    Assert.Equal(expected.ToArgb(), book.Worksheet(1).Cell(y + 1, x + 1).Style.Fill.BackgroundColor.Color.ToArgb())
                Next
            Next
        End Using
    End Function

    <Fact>
    Public Async Function WorkbookToPicture() As Task
        Dim folder As String = NewFolder()
        Dim source As String = Path.Combine(folder, "from.xlsx")
        Using book As New XLWorkbook()
            Dim sheet As IXLWorksheet = book.AddWorksheet("Sheet1")
            For y As Integer = 0 To 3
                For x As Integer = 0 To 4
                    sheet.Cell(y + 1, x + 1).Style.Fill.BackgroundColor = XLColor.FromColor(PixelColor(y, x))
                Next
            Next
            ' Accent1 lighter 40%, as Excel's palette writes it: Excel shows 95B3D7.
            sheet.Cell(4, 5).Style.Fill.BackgroundColor = XLColor.FromTheme(XLThemeColor.Accent1, 0.39997558519241921)
            book.SaveAs(source)
        End Using
        Dim target As String = Path.Combine(folder, "to.png")

        ' The model is built directly, so ExcelConverttoCell's size checks don't apply, and a
        ' workbook source is converted with cell sizes of 0.
        Using model As New PictureModel(source, target, 0, 0)
            Assert.True(Await model.InitializeAndCheckSize())
            Await ConvertInOrder(model, Nothing, CancellationToken.None)
        End Using

        ' Only the pixel at y 3, x 4 differs from the sheet's colours. It must come out as 95B3D7,
        ' so the theme colour has to be resolved together with its tint.
        AssertPicture(target, 5, 4, Function(y, x) If(y = 3 AndAlso x = 4, Color.FromArgb(&H95, &HB3, &HD7), PixelColor(y, x)))
    End Function

    <Fact>
    Public Async Function WorkbookWithoutFillAtA1IsRefused() As Task
        Dim folder As String = NewFolder()
        Dim source As String = Path.Combine(folder, "from.xlsx")
        Using book As New XLWorkbook()
            ' Only B2 has a fill and A1 has none. The size check must then throw
            ' MessageShowException rather than return False.
            book.AddWorksheet("Sheet1").Cell("B2").Style.Fill.BackgroundColor = XLColor.Red
            book.SaveAs(source)
        End Using

        Using model As New PictureModel(source, Path.Combine(folder, "to.png"), 0, 0)
            Await Assert.ThrowsAsync(Of MessageShowException)(Function() model.InitializeAndCheckSize())
        End Using
    End Function

    <Fact>
    Public Sub RangeListSplitsStayWithinExcelsLimit()
        Dim list As New ExcelRangeList()
        ' The addresses "AB1" to "AB500" are 3 to 5 characters long. They total 2392 characters
        ' plus 499 commas, so they can't fit in one list of 255.
        For row As Integer = 1 To 500
            list.Add("AB" & row)
        Next

        Dim cells As Integer = 0
        For i As Integer = 0 To list.SplitCount - 1
            Dim text As String = list.ToString(i)
            Assert.InRange(text.Length, 1, 255)
            ' ReturenCellCount is read right after ToString(i), because it reports the split that
            ' ToString returned last.
            Assert.Equal(text.Split(","c).Length, list.ReturenCellCount)
            cells += list.ReturenCellCount
        Next
        Assert.True(list.SplitCount > 1)
        Assert.Equal(500, cells)
    End Sub
End Class
