' Replacement for NetOffice and Excel: one .xlsx workbook held by ClosedXML.
Imports ClosedXML.Excel

Namespace ExcelApi

    Public Class Workbook
        Implements IDisposable

        Private ReadOnly _book As XLWorkbook

        Friend Sub New(book As XLWorkbook)
            _book = book
        End Sub

        ''' <summary>
        ''' The sheet at a 1-based position.
        ''' </summary>
        Public ReadOnly Property Worksheets(index As Integer) As Worksheet
            Get
                Return New Worksheet(_book.Worksheet(index))
            End Get
        End Property

        ''' <summary>
        ''' Saves to the file the workbook was opened from or last saved as.
        ''' </summary>
        Public Sub Save()
            _book.Save()
        End Sub

        Public Sub SaveAs(fileName As String)
            _book.SaveAs(fileName)
        End Sub

        Public Sub Close(saveChanges As Boolean)
            If saveChanges Then
                Save()
            End If
        End Sub

        ''' <summary>
        ''' No COM proxies are held, so there is nothing to release.
        ''' </summary>
        Public Sub DisposeChildInstances()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _book.Dispose()
        End Sub
    End Class
End Namespace
