Imports System.IO
Imports System.Threading
Imports System.Windows
Imports ExcelImageConv.Model
Imports ExcelImageConv.Model.SpecialException

Namespace Util
''' <summary>
''' Checks the main window's input, drives PictureModel and tells the user how it went.
''' </summary>
Public NotInheritable Class ExcelConverttoCell

    ''' <summary>
    ''' The class has only Shared members, so the private constructor keeps it from being created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Errors other than a cancel and a MessageShowException propagate to the caller.
    ''' </summary>
    Public Shared Async Function ConverttoCell(fromPath As String, toPath As String,
                                              cellHeight As Integer, cellWidth As Integer,
                                              progress As Action(Of ProgressModel),
                                              token As CancellationToken) As Task
        ' The checks run in this order and only the first failure is shown, so an empty toPath is
        ' reported as not selected even when the cell sizes are also below 1.
        Dim inputError As String = Nothing
        If String.IsNullOrEmpty(fromPath) OrElse String.IsNullOrEmpty(toPath) Then
            inputError = My.Resources.ApplicationResource.MainWindowNotSeleted
        ElseIf Not File.Exists(fromPath) Then
            inputError = My.Resources.ApplicationResource.MainWindowNoInputFile
        ElseIf String.Equals(Path.GetFullPath(fromPath), Path.GetFullPath(toPath), StringComparison.OrdinalIgnoreCase) Then
            inputError = My.Resources.ApplicationResource.MainWindowInputOutputError
        ElseIf cellHeight < 1 Then
            inputError = My.Resources.ApplicationResource.MainWindowCheckHight
        ElseIf cellWidth < 1 Then
            inputError = My.Resources.ApplicationResource.MainWindowCheckWidth
        End If
        ' A refused input ends the task normally after the message, so the caller sees no
        ' exception.
        If inputError IsNot Nothing Then
            ShowCaution(inputError)
            Return
        End If

        Try
            ' The Using block disposes the model on each Return and exception, and before the
            ' completion message.
            Using model As New PictureModel(fromPath, toPath, cellWidth, cellHeight)
                If Not Await model.InitializeAndCheckSize() Then
                    ShowCaution(My.Resources.ApplicationResource.MainWindowCheckSize)
                    Return
                End If
                ' AndAlso shows the question only when CheckPixelCount fails; answering Yes goes
                ' on to convert the large picture anyway.
                If Not model.CheckPixelCount() AndAlso
                    MessageBox.Show(My.Resources.ApplicationResource.MainWindowManyPixcels,
                                    My.Resources.ApplicationResource.MessageboxQuestion,
                                    MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                    Return
                End If
                ' A cancel through token comes back as OperationCanceledException and is caught
                ' below.
                Await model.Convert(AddressOf progress.Invoke, token)
            End Using
            ' This is reached only when Convert finished, because each early Return inside the
            ' Using skips it.
            ShowInformation(My.Resources.ApplicationResource.MainWindowComplete)
        Catch ex As OperationCanceledException
            ShowInformation(My.Resources.ApplicationResource.MainWindowCancelConvert)
        Catch ex As MessageShowException
            ShowCaution(ex.Message)
        End Try
    End Function

    Private Shared Sub ShowCaution(message As String)
        MessageBox.Show(message, My.Resources.ApplicationResource.MessageboxCaution, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    End Sub

    Private Shared Sub ShowInformation(message As String)
        MessageBox.Show(message, My.Resources.ApplicationResource.MessageboxInfo, MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub
End Class
End Namespace
