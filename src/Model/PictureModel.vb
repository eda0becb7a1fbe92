' Drives one conversion between a bitmap and an Excel workbook by pairing a source canvas with a
' destination canvas. The constructor picks the source type from the source extension.
' InitializeAndCheckSize then reads the source, rejects sizes beyond Excel's grid and only after
' that creates the destination canvas and its file, so Convert needs a True result first. Convert
' passes the caller's SynchronizationContext to the destination so progress callbacks run on the
' caller's thread, and Dispose disposes both canvases.
Imports System.IO
Imports System.Threading.Tasks
Imports System.Threading
Imports ExcelImageConv.Model.Canvas
Imports ExcelImageConv.Model.SpecialException

Namespace Model
Public Class PictureModel
    Implements IDisposable

    Private _fromData As AbstractCanvas
    Private _toData As AbstractCanvas
    Private _fromFilePath As String
    Private _toFilePath As String
    Private _cellWidth As Integer
    Private _cellHeight As Integer
    Private _sync As SynchronizationContext
    Private _beforeProgressValue As Integer

    Public Sub New(fromFilePath As String, toFilePath As String, cellWidth As Integer, cellHeight As Integer)
        _fromFilePath = fromFilePath
        _toFilePath = toFilePath
        _beforeProgressValue = 0
        _cellWidth = cellWidth
        _cellHeight = cellHeight

        ' The extension is compared in lower case, and any extension other than the Excel one is
        ' treated as a bitmap. A source Excel canvas keeps cell size 0 since it is only read.
        If (My.Resources.EXCEL_EXTENTION.Equals(Path.GetExtension(fromFilePath).ToLower())) Then
            _fromData = New ExcelCanvasNetOffice()
        Else
            _fromData = New BmpCamvas(0, 0)
        End If
    End Sub

    Public Async Function InitializeAndCheckSize() As Task(Of Boolean)
        Dim res As Boolean
        Await Task.Run(Sub()
                           _fromData.ReadFile(_fromFilePath)
                           ' An Excel source is rejected only when both sizes are 0, which happens
                           ' when A1 itself has no fill color.
                           If (TypeOf (_fromData) Is ExcelCanvasNetOffice AndAlso _fromData.Height = 0 AndAlso _fromData.Width = 0) Then
                               Throw New MessageShowException(My.Resources.ApplicationResource.PictureModelFromSizeZero)
                           End If
                           ' Bounds are Excel's 1048576 rows and 16384 columns; on False, no
                           ' destination canvas is created.
                           If (_fromData.Height > 1048576 OrElse _fromData.Width > 16384) Then
                               res = False
                           Else
                               res = True
                               If (My.Resources.EXCEL_EXTENTION.Equals(Path.GetExtension(_toFilePath).ToLower())) Then
                                   _toData = New ExcelCanvasNetOffice(_cellWidth, _cellHeight)
                               Else
                                   ' A bitmap destination gets the source size, while an Excel
                                   ' destination gets the cell sizes.
                                   _toData = New BmpCamvas(_fromData.Width, _fromData.Height)
                               End If
                               _toData.CreateCanvas(_toFilePath)
                           End If
                       End Sub)
        Return res
    End Function
    ''' <summary>
    ''' CLng widens the height before multiplying, so large images do not overflow Integer; e.g.
    ''' 50000 by 50000 is 2.5 billion.
    ''' </summary>
    Public Function CheckPixelCount() As Boolean
        If CLng(_fromData.Height) * _fromData.Width <= My.Settings.PixelsUpperLimit Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Async Function Convert(progress As CallbackProgress, token As CancellationToken) As Task
        ' SynchronizationContext.Current is read on the calling thread before the await, so posts
        ' made from the worker come back to that thread.
        Await _toData.Convert(progress, token, SynchronizationContext.Current, _fromData)
    End Function

    Public Delegate Sub CallbackProgress(progress As ProgressModel)


#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes every call after the first do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If (_fromData IsNot Nothing) Then
                    _fromData.Dispose()
                End If
                If (_toData IsNot Nothing) Then
                    _toData.Dispose()
                End If
            End If

            _fromData = Nothing
            _toData = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Progress message passed to CallbackProgress. ExcelCanvasNetOffice.Convert sends values from -5
''' to 100, resource text for the stage, and whether the stage can be cancelled. The parameterless
''' constructor leaves CanCancell False.
''' </summary>
Public Class ProgressModel

    Public Sub New()
        Me.ProgressText = String.Empty
        Me.ProgressValue = 0
    End Sub

    Public Sub New(value As Integer, work As String, cancell As Boolean)
        Me.ProgressText = work
        Me.ProgressValue = value
        Me.CanCancell = cancell
    End Sub

    Private _ProgressValue As Integer

    Public Property ProgressValue() As Integer
        Get
            Return _ProgressValue
        End Get
        Set(ByVal Value As Integer)
            _ProgressValue = Value
        End Set
    End Property

    Private _ProgressText As String

    Public Property ProgressText() As String

        Get
            Return _ProgressText
        End Get
        Set(ByVal Value As String)
            _ProgressText = Value
        End Set
    End Property

    Private _CanCancell As Boolean

    Public Property CanCancell() As Boolean
        Get
            Return _CanCancell
        End Get
        Set(ByVal Value As Boolean)
            _CanCancell = Value
        End Set
    End Property
End Class
End Namespace
