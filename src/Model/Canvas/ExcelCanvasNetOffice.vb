' Represents an image as an Excel worksheet driven through NetOffice: each cell's fill color is
' one pixel at 0-based (y, x), held in row y+1 and column x+1. CreateCanvas or ReadFile must run
' first, since each starts a hidden Excel instance through Initialize and selects the first
' worksheet, which every other member uses. Height and Width are found by scanning the first
' column and the first row for the first uncolored cell, and both are cached. Convert reads every
' pixel of another canvas, groups cell addresses by color, paints each group with a few range
' writes and saves to the path given to CreateCanvas. Release closes the workbook without saving
' and quits Excel.
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Threading.Tasks
Imports ExcelImageConv.Model
Imports ExcelImageConv.Model.SpecialException
Imports ExcelImageConv.Util
Imports NetOffice.ExcelApi
Imports NetOffice.ExcelApi.Enums


Namespace Model.Canvas
Public Class ExcelCanvasNetOffice
    Inherits AbstractCanvas

    Private Const FIRST As Integer = 1
    Private Const COLOR_NON As Integer = -4142
    ''' <summary>
    ''' These multipliers turn the constructor's cell sizes into Excel ColumnWidth and RowHeight;
    ''' e.g. cellWidth 20 gives width 1.2 and cellHeight 20 gives row height 15.
    ''' </summary>
    Private Const WIDTH_CORRECTION = 0.06
    Private Const HEIGHT_CORRECTION_EXCEL15 = 0.75
    Private Const HEIGHT_CORRECTION_EXCEL14 = 0.75

    Private _app As NetOffice.ExcelApi.Application
    Private _wb As Workbook
    Private _ws As Worksheet
    Private _cellWidth As Integer
    Private _cellHeight As Integer
    ''' <summary>
    ''' Row height multiplier, chosen in Initialize from the Excel version.
    ''' </summary>
    Private _cellCorrectionHeight As Single
    ''' <summary>
    ''' These cache the results of Height and Width. They stay Nothing until first read and are
    ''' never recomputed after that, so later painting is not reflected in them.
    ''' </summary>
    Private _rememberHeight As Integer?
    Private _rememberWidth As Integer?
    ''' <summary>
    ''' Non-Nothing once the workbook has a file, either opened by ReadFile or saved by SaveAs;
    ''' SaveFile then saves in place.
    ''' </summary>
    Private _saveFileName As String
    ''' <summary>
    ''' Destination path from CreateCanvas, used when Convert saves.
    ''' </summary>
    Private _createFilePath As String

    ''' <summary>
    ''' Turns a 1-based column number into Excel letters by taking base-26 digits with no zero
    ''' digit, least significant first, then reversing them. E.g. for 28: (27 mod 26)=1 gives B,
    ''' 27\26=1 continues the loop, (0 mod 26)=0 gives A, then 0 stops it, and reversing gives AB.
    ''' 26 gives Z alone.
    ''' </summary>
    Private Function GetColumnName(pColumn As Integer) As String
        Dim sColumn As Integer = 0
        Dim sColumnName As New StringBuilder()

        If (pColumn < FIRST) Then
            Throw New System.ApplicationException("Error Column Number")
        Else
            Do
                sColumn = (pColumn - FIRST) Mod 26
                sColumnName.Append(Chr(65 + sColumn))
                pColumn = (pColumn - FIRST) \ 26
            Loop While (pColumn <> FIRST - 1)
        End If

        Return StrReverse(sColumnName.ToString)
    End Function

    ''' <summary>
    ''' Packs a color as R + G*256 + B*65536, the byte order of Excel's Interior.Color; e.g. pure
    ''' red gives 255 and pure blue gives 16711680.
    ''' </summary>
    Private Function ColorToRGB(dat As Drawing.Color) As Integer
        Return dat.R + dat.G * 256 + dat.B * 256 * 256
    End Function

    ''' <summary>
    ''' Reverses ColorToRGB by taking successive base-256 digits; e.g. 65280 gives r=0, g=255, b=0.
    ''' The result is fully opaque.
    ''' </summary>
    Private Function RGBToColor(color As Integer) As Drawing.Color
        Dim r As Byte
        Dim g As Byte
        Dim b As Byte

        r = CType(color Mod 256, Byte)
        g = CType(Math.Floor(color / 256) Mod 256, Byte)
        b = CType(Math.Floor(color / 256 / 256) Mod 256, Byte)

        Return Drawing.Color.FromArgb(r, g, b)
    End Function

    ''' <summary>
    ''' Reads ColorIndex rather than Color, so that Height and Width can compare the result with
    ''' COLOR_NON.
    ''' </summary>
    Private Function GetColorIndex(y As Integer, x As Integer) As Integer
        Dim res As Integer

        Dim address As String
        ' & binds looser than +, so the address is the letters of column x+1 followed by row y+1;
        ' e.g. y=0, x=27 gives AB1.
        address = GetColumnName(x + 1) & y + 1

        Using cell As NetOffice.ExcelApi.Range = _ws.Range(address)
            res = cell.Interior.ColorIndex
        End Using

        Return res
    End Function

    ''' <summary>
    ''' Starts a new Excel instance. It is called by both CreateCanvas and ReadFile, so each canvas
    ''' owns its own instance.
    ''' </summary>
    Private Sub Initialize()
        Try
            _app = New NetOffice.ExcelApi.Application()
        Catch nex As ArgumentException
            Throw New MessageShowException(My.Resources.ApplicationResource.ExcelCanvasNetOfficeCreateError)
        End Try

        ' Version text such as 16.0 parses to 16 and takes the first case, 14.0 matches only the
        ' exact 14 case, and anything lower stops with the unsupported message.
        Dim version As Single = Single.Parse(_app.Version)
        Select Case version
            Case Is >= 15
                _cellCorrectionHeight = HEIGHT_CORRECTION_EXCEL15
            Case 14
                _cellCorrectionHeight = HEIGHT_CORRECTION_EXCEL14
            Case Else
                Throw New MessageShowException(My.Resources.ApplicationResource.ExcelCanvasNetOfficeNoSupport)
        End Select

        ' Excel runs hidden, with no screen updates and no alert prompts, so saving never waits on
        ' a dialog.
        _app.ScreenUpdating = False
        _app.Visible = False
        _app.DisplayAlerts = False
    End Sub

    ''' <summary>
    ''' Cell sizes default to 0. They matter only on a destination canvas, where SetColor and
    ''' Convert size rows and columns from them.
    ''' </summary>
    Public Sub New(Optional ByVal cellWidth As Integer = 0, Optional ByVal cellHeight As Integer = 0)
        _cellWidth = cellWidth
        _cellHeight = cellHeight
        _saveFileName = Nothing
    End Sub

    Public Overrides Sub CreateCanvas(filePath As String)
        ' An existing destination file is removed first; if it cannot be deleted, work stops
        ' before Excel is started.
        If File.Exists(filePath) Then
            Try
                File.Delete(filePath)
            Catch ex As Exception
                Throw New MessageShowException(My.Resources.ApplicationResource.ExcelCanvasNetOfficeDeleteError)
            End Try
        End If
        Initialize()

        ' _saveFileName stays Nothing here, so the save at the end of Convert uses SaveAs with
        ' this path.
        _createFilePath = filePath

        _wb = _app.Workbooks.Add()
        _ws = _wb.Worksheets(FIRST)
    End Sub

    Public Overrides Function GetColor(y As Integer, x As Integer) As Drawing.Color
        Dim res As Drawing.Color

        Dim address As String
        address = GetColumnName(x + 1) & y + 1

        Using cell As NetOffice.ExcelApi.Range = _ws.Range(address)
            res = RGBToColor(CInt(cell.Interior.Color))
        End Using

        Return res
    End Function

    ''' <summary>
    ''' Counts colored rows by walking column A down to the first cell whose ColorIndex is
    ''' COLOR_NON; e.g. rows 1-3 colored and row 4 not gives 3. If every row is colored, -1 is
    ''' cached.
    ''' </summary>
    Public Overrides ReadOnly Property Height As Integer
        Get
            If (Not _rememberHeight.HasValue) Then
                Dim res As Integer = -1
                For i As Integer = 0 To 1048575 'Excel最大行数
                    If (GetColorIndex(i, 0) = COLOR_NON) Then
                        res = i
                        Exit For
                    End If
                Next

                _rememberHeight = res
            End If

            Return _rememberHeight.Value
        End Get
    End Property

    ''' <summary>
    ''' Setting _saveFileName means a later SaveFile writes back to this file instead of the path it
    ''' is given.
    ''' </summary>
    Public Overrides Sub ReadFile(filePath As String)
        Initialize()

        _saveFileName = filePath

        _wb = _app.Workbooks.Open(filePath)
        _ws = _wb.Worksheets(FIRST)
    End Sub

    ''' <summary>
    ''' Closes the workbook, discarding unsaved changes, before quitting Excel, then releases the
    ''' NetOffice proxies of each. Either part is skipped if that object was never created.
    ''' </summary>
    Protected Overrides Sub Release()
        If (_wb IsNot Nothing) Then
            _wb.Close(False)
            _wb.DisposeChildInstances()
            _wb.Dispose()
        End If

        If (_app IsNot Nothing) Then
            _app.Quit()
            _app.DisposeChildInstances()
            _app.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Once a file name is known, the filePath argument is ignored and the workbook is saved in
    ''' place.
    ''' </summary>
    Public Overrides Sub SaveFile(filePath As String)
        If (_saveFileName IsNot Nothing) Then
            _wb.Save()
        Else
            _wb.SaveAs(filePath)
            _saveFileName = filePath
        End If
    End Sub

    ''' <summary>
    ''' Paints one cell. First-row cells also set their column's width and first-column cells set
    ''' their row's height, so painting a full grid sizes every used row and column.
    ''' </summary>
    Public Overrides Sub SetColor(y As Integer, x As Integer, dat As System.Drawing.Color)
        Dim address As String
        address = GetColumnName(x + 1) & y + 1

        Using cell = _ws.Range(address)
            cell.Interior.Color = ColorToRGB(dat)
            If y = 0 Then
                cell.ColumnWidth = _cellWidth * WIDTH_CORRECTION
            End If
            If x = 0 Then
                cell.RowHeight = _cellHeight * _cellCorrectionHeight
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Same scan as Height but along row 1, up to the last Excel column index; e.g. A1:E1 colored
    ''' gives 5.
    ''' </summary>
    Public Overrides ReadOnly Property Width As Integer
        Get
            If (Not _rememberWidth.HasValue) Then
                Dim res As Integer = -1
                For i As Integer = 0 To 16383 'Excel最大列数
                    If (GetColorIndex(0, i) = COLOR_NON) Then
                        res = i
                        Exit For
                    End If
                Next

                _rememberWidth = res
            End If

            Return _rememberWidth.Value
        End Get
    End Property

    Public Overrides Async Function Convert(progress As PictureModel.CallbackProgress, token As CancellationToken, sync As SynchronizationContext, fromData As AbstractCanvas) As Task
        ' Source size is read on the calling thread, before the worker task starts.
        Dim fromHeight As Integer = fromData.Height
        Dim fromWidth As Integer = fromData.Width
        Dim pixelCount As Integer = fromHeight * fromWidth
        Dim beforeProgressValue As Integer = 0

        Await Task.Run(Sub()
                           Dim progressVal = 0
                           ' Maps each distinct color to the addresses of the cells holding it, so
                           ' the write phase needs far fewer COM calls than one per pixel.
                           Dim range As New Dictionary(Of Drawing.Color, ExcelRangeList)()
                           For wy As Integer = 0 To fromHeight - 1
                               For wx As Integer = 0 To fromWidth - 1
                                   ' Cancellation is checked once per pixel here and once per
                                   ' color below; nothing checks it during the save.
                                   token.ThrowIfCancellationRequested()
                                   Dim color = fromData.GetColor(wy, wx)
                                   If (Not range.ContainsKey(color)) Then
                                       range.Add(color, New ExcelRangeList())
                                   End If

                                   Dim coord = GetColumnName(wx + 1) & wy + 1
                                   range(color).Add(coord)

                                   ' Rows and columns are sized during the read phase, the same
                                   ' way SetColor does it.
                                   If (wy = 0) Then
                                       Using r = _ws.Range(coord)
                                           r.ColumnWidth = _cellWidth * WIDTH_CORRECTION
                                       End Using
                                   End If
                                   If (wx = 0) Then
                                       Using r = _ws.Range(coord)
                                           r.RowHeight = _cellHeight * _cellCorrectionHeight
                                       End Using
                                   End If

                                   progressVal += 1
                                   ' Reading maps to values -5 through 45, computed as half the
                                   ' percent minus 5; e.g. 500 of 1000 pixels gives floor(25)-5 =
                                   ' 20.
                                   Dim now As Integer = CType(Math.Floor((progressVal / pixelCount * 100 / 2)) - 5, Integer)
                                   ' Posting only when the whole number changes limits how often
                                   ' the UI is updated. Because now is declared inside the loop,
                                   ' each posted lambda keeps its own value.
                                   If (beforeProgressValue <> now) Then
                                       beforeProgressValue = now
                                       sync.Post(Sub(s)
                                                     If (progress IsNot Nothing) Then
                                                         Dim pgr As New ProgressModel(now, My.Resources.ApplicationResource.ConvertExcelReadBMP, True)
                                                         progress.Invoke(pgr)
                                                     End If
                                                 End Sub, Nothing)
                                   End If
                               Next
                           Next

                           Dim call_writes As Integer = 0
                           ' Each color group is written with one Interior.Color assignment per
                           ' address string, as given by SplitCount and ToString(j).
                           For i As Integer = 0 To range.Keys.Count - 1
                               token.ThrowIfCancellationRequested()
                               Dim key = range.Keys.ElementAt(i)

                               For j As Integer = 0 To range(key).SplitCount - 1
                                   Dim address = range(key).ToString(j)
                                   Using r = _ws.Range(address)
                                       Try
                                           r.Interior.Color = ColorToRGB(key)
                                       Catch ex As Exception
                                           ' The exception carries the failing address and the
                                           ' call_writes count reached before this write.
                                           Throw New NetOfficeExcelException(call_writes, address, ex)
                                       End Try
                                       call_writes += range(key).ReturenCellCount
                                       ' Writing continues from 45 by half the percent of
                                       ' call_writes over pixelCount, reaching 95 when call_writes
                                       ' equals pixelCount; e.g. 600 of 1000 gives 45+30 = 75.
                                       Dim now As Integer = 45 + CType(Math.Floor((call_writes / pixelCount * 100 / 2)), Integer)
                                       If (beforeProgressValue <> now) Then
                                           beforeProgressValue = now
                                           sync.Post(Sub(s)
                                                         If (progress IsNot Nothing) Then
                                                             Dim pgr As New ProgressModel(now, My.Resources.ApplicationResource.ConvertExcelWriteExcel, True)
                                                             progress.Invoke(pgr)
                                                         End If
                                                     End Sub, Nothing)
                                       End If
                                   End Using
                               Next
                           Next

                           ' Saving and success are reported at fixed values 95 and 100, with
                           ' CanCancell False.
                           sync.Post(Sub(s)
                                         If (progress IsNot Nothing) Then
                                             Dim pgr As New ProgressModel(95, My.Resources.ApplicationResource.ConvertSaving, False)
                                             progress.Invoke(pgr)
                                         End If
                                     End Sub, Nothing)

                           ' With _saveFileName still Nothing from CreateCanvas, this is a SaveAs
                           ' to _createFilePath.
                           SaveFile(_createFilePath)

                           sync.Post(Sub(s)
                                         If (progress IsNot Nothing) Then
                                             Dim pgr As New ProgressModel(100, My.Resources.ApplicationResource.ConvertSuccess, False)
                                             progress.Invoke(pgr)
                                         End If
                                     End Sub, Nothing)
                       End Sub)
    End Function


End Class
End Namespace
