Imports System.Windows.Controls
Imports Microsoft.WindowsAPICodePack.Taskbar

Namespace Util
''' <summary>
''' Shows the conversion's progress on the window's bar and, where supported, on the taskbar.
''' </summary>
Public Class ProgressBarUtil

    Private ReadOnly _bar As ProgressBar

    Public Sub New(bar As ProgressBar)
        _bar = bar
    End Sub

    Public WriteOnly Property ProgressValue As Integer
        Set(value As Integer)
            _bar.Value = value
            If NativeMethods.IsWindowsTaskbarSupported() Then
                TaskbarManager.Instance().SetProgressValue(_bar.Value, _bar.Maximum)
            End If
        End Set
    End Property
End Class
End Namespace
