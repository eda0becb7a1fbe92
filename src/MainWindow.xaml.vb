' Drives the main window of a tool that turns a worksheet into tiles. The user picks source and
' destination paths through file dialogs, enters tile height and width, and starts the conversion
' with one button. While ExcelConverttoCell.ConverttoCell runs, that same button acts as a cancel
' control. The two clicks share the _converting flag and the _cancell token source. Progress
' reports from the converter come back through a callback that updates the bar wrapper, the status
' label and the button's enabled state. The window height is recomputed from the stacked controls'
' heights on load and whenever the settings expander opens or closes.
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports NetOffice.ExcelApi
Imports ExcelImageConv.Util
Imports ExcelImageConv.Model
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' メインウィンドウ
''' </summary>
Partial Public Class MainWindow

    ''' <summary>
    ''' 設定項目が展開されている時の高さ
    ''' </summary>
    Private _expanderHeight As Double

    ''' <summary>
    ''' 変換中
    ''' </summary>
    Private _converting As Boolean

    ''' <summary>
    ''' キャンセルトークン
    ''' </summary>
    Private _cancell As CancellationTokenSource

    ''' <summary>
    ''' 進捗度合いバー
    ''' </summary>
    Private _progress As ProgressBarUtil

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' フォーム読込
    ''' </summary>
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.Icon = NativeMethods.GetImageSource(My.Resources.AppIcon.ToBitmap())
        ' ActualHeight is read only once, here. CalcateHeight always adds this value and adds
        ' CellSetting.Height on top when the expander is open, so this is treated as the
        ' expander's height without its settings content.
        Me._expanderHeight = ExpanderSetting.ActualHeight

        ' プログレスバー用分離
        Me._progress = New ProgressBarUtil(Me.ProgressConvert)

        ' 作業中はブランク
        Me.CurrentWork.Content = String.Empty

        ' コンテンツによってフォームサイズを再計算
        Me.Height = Me.CalcateHeight()
    End Sub

    ''' <summary>
    ''' 設定項目展開/格納
    ''' </summary>
    Private Sub ExpanderSetting_Expanded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles ExpanderSetting.Collapsed, ExpanderSetting.Expanded
        ' コンテンツによってフォームサイズを再計算
        Me.Height = Me.CalcateHeight()
    End Sub

    ''' <summary>
    ''' コンテンツに基づく高さ計算
    ''' </summary>
    ''' <returns>コンテンツ合計</returns>
    Private Function CalcateHeight() As Double
        Dim controls As UIElement() = {
            HowToUse,
            GuideFrom, GridFrom, Space1, GuidTo, GridTo, ExpanderSetting, Space2,
            GuidProgress, GridProgress, CurrentWork
        }
        ' The sum starts from a fixed 70. For example, with _expanderHeight 25 and
        ' CellSetting.Height 60, the expander adds 25 when collapsed and 85 when expanded.
        Dim rtn As Double = 70

        For Each target As UIElement In controls
            ' 高さ累計
            If TypeOf target Is Panel Then
                rtn += DirectCast(target, Panel).Height
            ElseIf TypeOf target Is TextBlock Then
                rtn += DirectCast(target, FrameworkElement).Height
            Else
                If target.Equals(ExpanderSetting) Then
                    rtn += Me._expanderHeight
                    If DirectCast(target, Expander).IsExpanded Then
                        rtn += CellSetting.Height
                        Continue For
                    End If
                Else
                    ' Any other listed element must be a Control, or this DirectCast throws.
                    rtn += DirectCast(target, Control).Height
                End If
            End If
        Next

        Return rtn
    End Function

    ''' <summary>
    ''' EXCELシートを読み込む元ファイルの選択
    ''' </summary>
    Private Sub ButtonFrom_Click(sender As Object, e As RoutedEventArgs) Handles ButtonFrom.Click
        Using fromDialog As New Forms.OpenFileDialog()
            Dim fromText As String = Me.TextFrom.Text

            ' A path without a directory part gives an empty InitialDirectory, and the dialog then
            ' uses its default folder.
            If String.IsNullOrEmpty(fromText) Then
                fromDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Else
                fromDialog.InitialDirectory = IO.Path.GetDirectoryName(fromText)
                fromDialog.FileName = IO.Path.GetFileName(fromText)
            End If
            fromDialog.Filter = My.Resources.ApplicationResource.MainWindowReadDialogExt
            ' FilterIndex is 1-based, so the read dialog preselects the second entry of its
            ' resource filter string, while the save dialog uses the first.
            fromDialog.FilterIndex = 2
            fromDialog.Title = My.Resources.ApplicationResource.MainWindowReadDialogTitle
            ' RestoreDirectory puts the process's current directory back after the dialog closes.
            fromDialog.RestoreDirectory = True

            ' ダイアログを表示する
            If fromDialog.ShowDialog() = Forms.DialogResult.OK Then
                Me.TextFrom.Text = fromDialog.FileName
            End If
        End Using
    End Sub

    ''' <summary>
    ''' EXCELシートを保存するファイルの選択
    ''' </summary>
    Private Sub ButtonTo_Click(sender As Object, e As RoutedEventArgs) Handles ButtonTo.Click
        Using toDialog As New Forms.SaveFileDialog()
            Dim toText As String = Me.TextTo.Text

            If String.IsNullOrEmpty(toText) Then
                toDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            Else
                toDialog.InitialDirectory = IO.Path.GetDirectoryName(toText)
                toDialog.FileName = IO.Path.GetFileName(toText)
            End If
            toDialog.Filter = My.Resources.ApplicationResource.MainWindowSaveDialogExt
            toDialog.FilterIndex = 1
            toDialog.Title = My.Resources.ApplicationResource.MainWindowSaveDialogTitle
            toDialog.RestoreDirectory = True

            ' ダイアログを表示する
            If toDialog.ShowDialog() = Forms.DialogResult.OK Then
                Me.TextTo.Text = toDialog.FileName
            End If
        End Using
    End Sub

    ''' <summary>
    ''' EXCELシートをタイルに変換
    ''' </summary>
    Private Async Sub ButtonProgress_Click(sender As Object, e As RoutedEventArgs) Handles ButtonProgress.Click
        ' 変換中はキャンセル
        If Me._converting Then
            ' A second click only signals the token. The Finally block of the first,
            ' still-awaiting click resets the UI once ConverttoCell returns or throws.
            Me._cancell.Cancel()
            Return
        End If

        ' キャンセル可能状態にする
        Me._cancell = New CancellationTokenSource()

        ' プログレスバー真ん中に於いてキャンセルボタンに変化
        Me.ProgressConvert.Value = 50
        Me.ButtonProgress.IsEnabled = False
        Me.ButtonProgress.Content = "Cancell"
        Me.ButtonProgress.IsEnabled = True
        ' The taskbar progress mirrors the bar only where the platform supports it. The same check
        ' guards the reset in Finally.
        If NativeMethods.IsWindowsTaskbarSupported() Then
            TaskbarManager.Instance().SetProgressValue(Me.ProgressConvert.Value, Me.ProgressConvert.Maximum)
        End If

        ' 変換中に変える
        Me._converting = True

        ' An empty or non-numeric tile size is passed as 0, which ConverttoCell reports to the user.
        ' There is no Catch, so any conversion error propagates. Finally still resets the button
        ' and progress bar first.
        Dim cellHeight As Integer, cellWidth As Integer
        Integer.TryParse(Me.TextCellHeight.Text, cellHeight)
        Integer.TryParse(Me.TextCellWidth.Text, cellWidth)
        Try
            ' 変換処理
            Await ExcelConverttoCell.ConverttoCell(
                 Me.TextFrom.Text, Me.TextTo.Text,
                 cellHeight, cellWidth,
                 New Action(Of ProgressModel)(
                     Sub(value As ProgressModel)
                         ' 進捗度合い設定
                         Me._progress.ProgressValue = value.ProgressValue
                         ' 作業中表示
                         Me.CurrentWork.Content = value.ProgressText
                         ' 中断ボタン動作
                         If value.CanCancell Then
                             ' The converter decides through CanCancell when the button is
                             ' clickable, so a click cannot happen during steps it reports as not
                             ' cancellable.
                             Me.ButtonProgress.IsEnabled = True
                         Else
                             Me.ButtonProgress.IsEnabled = False
                         End If
                     End Sub
                     ), Me._cancell.Token)
        Finally
            ' 変換中に終えた
            Me._converting = False

            ' キャンセルボタンから元に戻す
            Me.ProgressConvert.Value = Me.ProgressConvert.Maximum
            Me.ButtonProgress.IsEnabled = False
            ' The labels "Change" and "Cancell" are hard-coded, unlike the dialog texts, which
            ' come from resources.
            Me.ButtonProgress.Content = "Change"
            Me.ButtonProgress.IsEnabled = True
            If NativeMethods.IsWindowsTaskbarSupported() Then
                TaskbarManager.Instance().SetProgressValue(Me.ProgressConvert.Value, Me.ProgressConvert.Maximum)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' バージョン情報ダイアログ
    ''' </summary>
    Private Sub ContextMenuAbout_Click(sender As Object, e As RoutedEventArgs) Handles ContextMenuAbout.Click
        ' ShowDialog is modal, so the main window is blocked until the About dialog closes.
        Dim ad As New AboutDialog()
        ad.ShowDialog()
    End Sub

    ''' <summary>
    ''' 閉じる
    ''' </summary>
    Private Sub ContextMenuExit_Click(sender As Object, e As RoutedEventArgs) Handles ContextMenuExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Githubのヘルプページを開く
    ''' </summary>
    Private Sub ContextMenuHelp_Click(sender As Object, e As RoutedEventArgs) Handles ContextMenuHelp.Click
        Try
            ' Passing a URL string to Process.Start opens it with the system's default handler.
            ' Any failure is caught and shown as a caution message instead of crashing the window.
            Process.Start(My.Resources.ApplicationResource.MainWindowOpenHelpURL)
        Catch ex As Exception
            MessageBox.Show(
                My.Resources.ApplicationResource.MainWindowOpenHelpError,
                My.Resources.ApplicationResource.MessageboxCaution,
                MessageBoxButton.OK,
                MessageBoxImage.Exclamation
                )
        End Try
    End Sub

End Class
