' Wraps a System.Drawing bitmap as a canvas whose pixels are edited in a managed byte array
' instead of through the bitmap itself. CreateCanvas (a new 24-bit image of the constructor's
' size) or ReadFile (an existing 24- or 32-bit file) must run first: each locks the bits, copies
' them into _pixels and remembers the path. GetColor and SetColor then work only on that array,
' and SaveFile copies it back, unlocks and encodes. Convert runs on a worker task, copies every
' pixel from another canvas, reports progress through the given SynchronizationContext and ends by
' saving to the remembered path.
Imports ExcelImageConv.Model.PictureModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Threading
Imports ExcelImageConv.Model.SpecialException

Namespace Model.Canvas

    ''' <summary>
    ''' BitmapのGUI(.net)操作用ラッパ
    ''' </summary>
    ''' <remarks>遅い・・</remarks>
    <Serializable()>
    Public Class BmpCamvas
        Inherits AbstractCanvas

        ''' <summary>
        ''' Stays locked from CreateCanvas or ReadFile until SaveFile or Release unlocks it; Width
        ''' and Height read it directly, so it must be set before either is used.
        ''' </summary>
        Private _img As Bitmap

        '-- キャンバス作成時のサイズ
        Private _createBmpWidth As Integer

        '-- キャンバス作成時のサイズ
        Private _createBmpHeight As Integer

        '画像の幅や高さを取得するため
        Private _bmpData As BitmapData
        '画像のビットデータ
        Private _pixels As Byte()
        '1ピクセル当たりのバイト数
        Private _pixcelByteSize As Integer
        'アンロック実行済か否か
        Private _unlockBitsFlg As Boolean
        'create時に保持しておく保存先ファイルパス
        Private _createFilePath As String

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="width"></param>
        ''' <param name="height"></param>
        ''' <remarks>コンストラクタオバロとはコレいかに</remarks>
        Public Sub New(Optional width As Integer = Nothing, Optional height As Integer = Nothing)
            ' When an argument is omitted, the Nothing default becomes 0 for an Integer, so the
            ' sizes only matter to CreateCanvas and should be passed when it will be used.
            _createBmpWidth = width
            _createBmpHeight = height
        End Sub

        ''' <summary>
        ''' ImageFormat対応するimageCodecInfoを返す
        ''' </summary>
        ''' <param name="format"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function GetEncoderInfo(ByVal format As System.Drawing.Imaging.ImageFormat) _
                As System.Drawing.Imaging.ImageCodecInfo
            ' Returns the first installed encoder whose format GUID matches, or Nothing when none
            ' does.
            Dim j As Integer
            Dim encoders As System.Drawing.Imaging.ImageCodecInfo()
            encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
            For j = 0 To encoders.Length - 1
                If encoders(j).FormatID = format.Guid Then
                    Return encoders(j)
                End If
            Next j
            Return Nothing
        End Function

        ''' <summary>
        ''' 新規キャンバス作成
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <remarks></remarks>
        Public Overrides Sub CreateCanvas(filePath As String)
            _createFilePath = filePath
            ' Always 24 bits per pixel, so the byte size worked out below is 3 and there is no
            ' alpha byte.
            _img = New Bitmap(_createBmpWidth, _createBmpHeight, PixelFormat.Format24bppRgb)

            _bmpData = _img.LockBits(New Rectangle(0, 0, _img.Width, _img.Height),
                                    ImageLockMode.ReadWrite, _img.PixelFormat)

            ' A negative stride means rows are stored bottom-up, which the offset arithmetic in
            ' GetColor and SetColor cannot handle; the bits are unlocked first so the bitmap is
            ' not left locked when the exception leaves.
            If 0 > _bmpData.Stride Then
                _img.UnlockBits(_bmpData)
                Throw New ArgumentException("ボトムアップ形式のイメージには対応していません。", "img")
            End If

            _pixcelByteSize = Math.Floor(Image.GetPixelFormatSize(_img.PixelFormat) / 8)
            Dim offset As IntPtr = _bmpData.Scan0
            ' The buffer covers stride times height bytes, padding included, so one row offset is
            ' y times the stride and not y times width times pixel size.
            ReDim _pixels(_bmpData.Stride * _img.Height - 1)
            Marshal.Copy(offset, _pixels, 0, _pixels.Length)
        End Sub

        ''' <summary>
        ''' 指定座標色取得
        ''' </summary>
        ''' <param name="y"></param>
        ''' <param name="x"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function GetColor(y As Integer, x As Integer) As Color
            ' For a 24-bit image 10 pixels wide with a stride of 32, pixel (y=2, x=3) starts at
            ' 2*32 + 3*3 = 73; the bytes are stored blue, green, red, so B is at 73, G at 74 and R
            ' at 75.
            Dim offset As Integer = y * _bmpData.Stride + x * _pixcelByteSize
            Dim r = _pixels(offset + 2)
            Dim g = _pixels(offset + 1)
            Dim b = _pixels(offset)

            ' The three-argument FromArgb gives a fully opaque colour, so in a 32-bit file the
            ' alpha byte at offset + 3 is ignored.
            Return Color.FromArgb(r, g, b)
        End Function

        ''' <summary>
        ''' キャンバスの高さを取得する
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property Height As Integer
            Get
                Return _img.Height
            End Get
        End Property

        ''' <summary>
        ''' ファイル読込　
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <remarks></remarks>
        Public Overrides Sub ReadFile(filePath As String)
            _createFilePath = filePath
            ' Read from a copy in memory, so the file is not held open and can be saved over.
            _img = New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(filePath)))

            ' The bits are locked in the file's own pixel format; the depth check below decides
            ' whether that format is usable. ReadWrite, so the edits SaveFile copies back reach the
            ' bitmap.
            _bmpData = _img.LockBits(New Rectangle(0, 0, _img.Width, _img.Height),
                                    ImageLockMode.ReadWrite, _img.PixelFormat)

            If 0 > _bmpData.Stride Then
                _img.UnlockBits(_bmpData)
                Throw New ArgumentException(My.Resources.ApplicationResource.BmpCamvasFIleIsBottomUp, "img")
            End If

            ' Only 24- and 32-bit formats pass, because GetColor and SetColor assume at least
            ' three bytes in B, G, R order; for any other depth the message gets the depth in
            ' place of $1 and the bits stay locked until Release.
            Dim depth = Image.GetPixelFormatSize(_img.PixelFormat)
            Select Case depth
                Case 24, 32
                    ' Gives 3 bytes per pixel for 24 bits and 4 for 32, the step between
                    ' neighbouring pixels in a row.
                    _pixcelByteSize = Math.Floor(Image.GetPixelFormatSize(_img.PixelFormat) / 8)
                    Dim offset As IntPtr = _bmpData.Scan0
                    ReDim _pixels(_bmpData.Stride * _img.Height - 1)
                    Marshal.Copy(offset, _pixels, 0, _pixels.Length)
                Case Else
                    Throw New MessageShowException(My.Resources.ApplicationResource.BmpCamvasNot24bitColor.Replace("$1", depth.ToString))
            End Select
        End Sub

        ''' <summary>
        ''' GUI処理クラスコール
        ''' </summary>
        ''' <remarks>漏れメモリあるよ</remarks>
        Protected Overrides Sub Release()
            ' Called from the base Dispose only once; skips the unlock when SaveFile already did
            ' it, because the bits must not be unlocked twice.
            If _img IsNot Nothing Then
                If Not _unlockBitsFlg Then
                    _img.UnlockBits(_bmpData)
                End If
                _pixels = Nothing
                _img.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' ファイル保存
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <remarks></remarks>
        Public Overrides Sub SaveFile(filePath As String)
            Dim offset As IntPtr = _bmpData.Scan0
            ' Edits live only in _pixels until this copy, so anything set after it never reaches
            ' the bitmap or the file.
            Marshal.Copy(_pixels, 0, offset, _pixels.Length)
            _img.UnlockBits(_bmpData)
            ' Marks the bits as unlocked so Release will not unlock them again.
            _unlockBitsFlg = True

            ' The lower-cased extension, dot included, selects the encoder; it is compared against
            ' resource strings, and any extension that matches none of them is rejected before
            ' anything is written.
            Dim extention As String = IO.Path.GetExtension(filePath).ToLower
            Select Case extention
                Case My.Resources.JPG_EXTENTION
                    '品質に関するパラメタ
                    Dim qualityEncoder As System.Drawing.Imaging.Encoder =
                            System.Drawing.Imaging.Encoder.Quality
                    ' Quality 90 on the JPEG encoder's 0 to 100 scale; the other formats are saved
                    ' with default settings.
                    Dim qualityParam As New EncoderParameter _
                        (qualityEncoder, 90L)
                    Dim encoderParams As New EncoderParameters(1)
                    encoderParams.Param(0) = qualityParam
                    Dim imageEncoder As System.Drawing.Imaging.ImageCodecInfo =
                            GetEncoderInfo(System.Drawing.Imaging.ImageFormat.Jpeg)
                    _img.Save(filePath, imageEncoder, encoderParams)
                Case My.Resources.BMP_EXTENTION
                    _img.Save(filePath, System.Drawing.Imaging.ImageFormat.Bmp)
                Case My.Resources.GIF_EXTENTION
                    _img.Save(filePath, System.Drawing.Imaging.ImageFormat.Gif)
                Case My.Resources.PNG_EXTENTION
                    _img.Save(filePath, System.Drawing.Imaging.ImageFormat.Png)
                Case My.Resources.TIFF_EXTENTION
                    _img.Save(filePath, System.Drawing.Imaging.ImageFormat.Tiff)
                Case Else
                    Throw New MessageShowException(My.Resources.ApplicationResource.ConvertSavingFormatError)
            End Select
        End Sub

        ''' <summary>
        ''' 指定座標に色設定
        ''' </summary>
        ''' <param name="y"></param>
        ''' <param name="x"></param>
        ''' <param name="dat"></param>
        ''' <remarks></remarks>
        Public Overrides Sub SetColor(y As Integer, x As Integer, dat As Color)
            ' Same offset rule as GetColor; in a 32-bit image the alpha byte at offset + 3 keeps
            ' its value.
            Dim offset As Integer = y * _bmpData.Stride + x * _pixcelByteSize
            _pixels(offset + 2) = dat.R
            _pixels(offset + 1) = dat.G
            _pixels(offset) = dat.B
        End Sub

        ''' <summary>
        ''' キャンバス幅取得
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides ReadOnly Property Width As Integer
            Get
                Return _img.Width
            End Get
        End Property

        ''' <summary>
        ''' コンバート
        ''' </summary>
        ''' <param name="progress"></param>
        ''' <param name="token"></param>
        ''' <param name="sync"></param>
        ''' <param name="fromData"></param>
        ''' <remarks>デバッグ用にStepOverプロパ</remarks>
        <DebuggerStepThrough()>
        Public Overrides Async Function Convert(ByVal progress As CallbackProgress,
                                                ByVal token As CancellationToken,
                                                ByVal sync As SynchronizationContext,
                                                ByVal fromData As AbstractCanvas) As Task
            '-- 最後に通知した進捗率
            Dim iLast As Integer = 0

            ' The whole copy runs on a thread-pool thread; only the progress callbacks are sent
            ' back through sync, so the caller's thread stays free while the pixels are copied.
            Await Task.Run(
                New Action(Sub()
                               '-- 処理実行数カウント
                               Dim procCnt As Integer = 0
                               '-- 全処理数
                               Dim allCnt As Integer = Me.Width * Me.Height

                               For iY = 0 To Me.Height - 1
                                   For iX = 0 To Me.Width - 1
                                       '-- 進捗率
                                       Dim progressPercent As Integer = 0

                                       ' Checked before each pixel; cancelling throws out of the
                                       ' task, which ends the await with that exception, and the
                                       ' canvas is not saved.
                                       token.ThrowIfCancellationRequested()

                                       ' Reads the same coordinates from fromData, so the source
                                       ' must be at least as wide and high as this canvas.
                                       Me.SetColor(iY, iX, fromData.GetColor(iY, iX))

                                       procCnt = procCnt + 1
                                       ' The loop is scaled to 95 percent, keeping 100 for after
                                       ' the save; with 200 pixels, pixel 100 gives floor(100 /
                                       ' 200 * 0.95 * 100) = floor(47.5) = 47.
                                       progressPercent = Math.Floor(procCnt / allCnt * 0.95 * 100)
                                       ' A post happens only when the whole percentage changes, so
                                       ' a large image gives about 95 posts and not one per pixel.
                                       If progressPercent <> iLast Then
                                           iLast = progressPercent
                                           sync.Post(
                                                 Sub(state)
                                                     If progress IsNot Nothing Then
                                                         '途中経過を通知
                                                         Dim process As New ProgressModel(
                                                                 progressPercent,
                                                                 My.Resources.ApplicationResource.ConvertProcessing,
                                                                 True)
                                                         progress(process)
                                                     End If
                                                 End Sub,
                                           Nothing)
                                       End If
                                   Next
                               Next

                               ' Writes to the path remembered by CreateCanvas or ReadFile; the
                               ' extension of that path picks the format.
                               Me.SaveFile(_createFilePath)

                               ' The final report gives 100 with the success message and the last
                               ' flag set to False, unlike the True of the updates during the
                               ' loop.
                               sync.Post(
                                      Sub(state)
                                          If progress IsNot Nothing Then
                                              '終端座標
                                              Dim process As New ProgressModel(
                                                      100,
                                                      My.Resources.ApplicationResource.ConvertSuccess,
                                                      False)
                                              progress(process)
                                          End If
                                      End Sub,
                                    Nothing)
                           End Sub))
        End Function

    End Class
End Namespace
