Imports System.IO
Imports System.Reflection

''' <summary>
''' AboutDialog.xaml の相互作用ロジック
''' </summary>
Partial Public Class AboutDialog

    Private Const NETOFFICE_FILENAME As String = "NetOffice.dll"

    Private Function CreateAbout(fileName As String, license As String) As String
        ' The file name is resolved against the application directory, so callers pass a bare file
        ' name.
        Dim fileVersionInfo As FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Path.Combine(My.Application.Info.DirectoryPath, fileName))
        Dim buf As String = My.Resources.ApplicationResource.AboutDialogWindowAbout
        Try
            Return buf.Replace("$1", fileVersionInfo.ProductName).
                Replace("$2", fileVersionInfo.LegalCopyright).
                Replace("$3", fileVersionInfo.FileVersion).
                Replace("$4", license)
        Catch ex As Exception
            ' Any exception during the replacements yields an empty text, but a failure in
            ' GetVersionInfo above is not caught here.
            Return String.Empty
        End Try
    End Function

    Private Sub AboutDialog_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Only the entry assembly's file name is passed, since CreateAbout resolves it against the
        ' application directory.
        Me.TextBlockExcelImageConv.Text = CreateAbout(Path.GetFileName(Assembly.GetEntryAssembly.Location), My.Resources.ApplicationResource.AboutDialogWindowThisLicense)
        ' The same template is filled for NetOffice.dll, with its license text fixed rather than
        ' read from resources.
        Me.TextBlockNetOffice.Text = CreateAbout(NETOFFICE_FILENAME, "MIT License")
    End Sub

    Private Sub ButtonClose_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles ButtonClose.Click
        Me.Close()
    End Sub

End Class
