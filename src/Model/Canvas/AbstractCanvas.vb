Imports ExcelImageConv.Model.PictureModel
Imports System.Drawing
Imports System.Threading

Namespace Model.Canvas

    ''' <summary>
    ''' キャンバス系クラスの基
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public MustInherit Class AbstractCanvas
        Implements IDisposable

        MustOverride ReadOnly Property Height As Integer
        MustOverride ReadOnly Property Width As Integer

        ''' <summary>
        ''' ファイル読込
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <remarks></remarks>
        Public MustOverride Sub ReadFile(ByVal filePath As String)

        ''' <summary>
        ''' キャンバス作成
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <remarks></remarks>
        Public MustOverride Sub CreateCanvas(ByVal filePath As String)

        ''' <summary>
        ''' ファイル保存
        ''' </summary>
        ''' <param name="filePath"></param>
        ''' <remarks></remarks>
        Public MustOverride Sub SaveFile(ByVal filePath As String)

        ''' <summary>
        ''' 指定座標色取得
        ''' </summary>
        ''' <param name="y"></param>
        ''' <param name="x"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public MustOverride Function GetColor(ByVal y As Integer, ByVal x As Integer) As Color

        ''' <summary>
        ''' 指定座標に色設定
        ''' </summary>
        ''' <param name="y"></param>
        ''' <param name="x"></param>
        ''' <param name="dat"></param>
        ''' <remarks></remarks>
        Public MustOverride Sub SetColor(ByVal y As Integer, ByVal x As Integer, dat As Color)

        ''' <summary>
        ''' コンバート実行
        ''' </summary>
        ''' <param name="progress"></param>
        ''' <param name="token"></param>
        ''' <param name="sync"></param>
        ''' <param name="fromData"></param>
        ''' <remarks></remarks>
        Public MustOverride Function Convert(ByVal progress As CallbackProgress,
                                             ByVal token As CancellationToken,
                                             ByVal sync As SynchronizationContext,
                                             ByVal fromData As AbstractCanvas) _
                                             As Task

        ''' <summary>
        ''' リソース開放実装クラスのコール
        ''' </summary>
        ''' <remarks></remarks>
        Protected MustOverride Sub Release()

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub New()
        End Sub

#Region "Dispose実装用"
        ''' <summary>
        ''' Dispose(True) calls Release at most once; later calls find this flag set and do nothing.
        ''' </summary>
        Private disposedValue As Boolean ' 重複する呼び出しを検出するには

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                ' Release runs only when disposing is True; this class declares no finalizer, so
                ' that is the Dispose() path.
                If disposing Then
                    Release()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            ' Any finalizer a subclass adds is skipped after an explicit Dispose.
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region

    End Class
End Namespace
