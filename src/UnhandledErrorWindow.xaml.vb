' Shows an exception's details in a window with the system's stock error icon and lets the user
' copy them. The Exception property must be set before the window loads, because the Loaded
' handler builds the text from it.
Imports System.Text
Imports ExcelImageConv.Util.NativeMethods

Public Class UnhandledErrorWindow

    Private _Exception As Exception

    Public WriteOnly Property Exception As System.Exception
        Set(value As System.Exception)
            _Exception = value
        End Set
    End Property

    Private Sub UnhandledErrorWindow_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' The text holds the exception's own ToString and, when present, the inner exception's
        ' ToString again, between marker lines.
        txtErrorInfo.Text = CreateErrorInfo(_Exception)
        Try
            ' Both the icon and the bitmap made from it are disposed once the image source is
            ' built; any failure only leaves the window without an icon, so showing the error
            ' cannot fail here.
            Using errorIcon = GetLargeIcon(SHSTOCKICONID.SIID_ERROR), iconBmp = errorIcon.ToBitmap
                imgIcon.Source = GetImageSource(iconBmp)
            End Using
        Catch ex As Exception
            imgIcon.Source = Nothing
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnClipBoardCopy_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnClipBoardCopy.Click
        ' Selecting all first makes Copy put the whole text on the clipboard and not just the
        ' user's selection.
        txtErrorInfo.SelectAll()
        txtErrorInfo.Copy()
    End Sub

    Private Function CreateErrorInfo(ex As Exception) As String
        Dim builder As StringBuilder = New StringBuilder
        builder.AppendLine("Trace---")
        builder.AppendLine(ex.ToString)
        If ex.InnerException IsNot Nothing Then
            builder.AppendLine("Inner---")
            builder.AppendLine(ex.InnerException.ToString)
        End If
        builder.AppendLine("End-----")

        Return builder.ToString
    End Function

End Class
