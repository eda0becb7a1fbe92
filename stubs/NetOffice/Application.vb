' Replacement for NetOffice and Excel: this Application starts no Excel. Its workbooks are .xlsx
' files read and written through EPPlus.
Namespace ExcelApi

    Public Class Application
        Implements IDisposable

        Public Sub New()
            Workbooks = New Workbooks()
        End Sub

        ''' <summary>
        ''' The Excel version this replacement answers as.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0"

        ' No window is drawn, so these are only kept.
        Public Property ScreenUpdating As Boolean
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean

        Public ReadOnly Property Workbooks As Workbooks

        ''' <summary>
        ''' No Excel process runs, so there is nothing to end.
        ''' </summary>
        Public Sub Quit()
        End Sub

        ''' <summary>
        ''' No COM proxies are held, so there is nothing to release.
        ''' </summary>
        Public Sub DisposeChildInstances()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
