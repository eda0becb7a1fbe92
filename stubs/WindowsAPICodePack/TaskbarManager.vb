' Stand-in for the Windows API Code Pack's TaskbarManager. The taskbar belongs to the Windows shell,
' which is not driven here: the progress it is given is only kept.
Namespace Taskbar

    Public Class TaskbarManager

        Public Shared ReadOnly Property Instance As New TaskbarManager()

        Private _progressValue As Integer
        Private _progressMaximum As Integer

        Public ReadOnly Property ProgressValue As Integer
            Get
                Return _progressValue
            End Get
        End Property

        Public ReadOnly Property ProgressMaximum As Integer
            Get
                Return _progressMaximum
            End Get
        End Property

        Public Sub SetProgressValue(currentValue As Integer, maximumValue As Integer)
            _progressValue = currentValue
            _progressMaximum = maximumValue
        End Sub
    End Class
End Namespace
