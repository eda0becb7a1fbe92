' Replacement for NetOffice and Excel: one worksheet held by EPPlus.
Imports OfficeOpenXml

Namespace ExcelApi

    Public Class Worksheet

        Private ReadOnly _sheet As ExcelWorksheet
        Private ReadOnly _book As Workbook

        Friend Sub New(sheet As ExcelWorksheet, book As Workbook)
            _sheet = sheet
            _book = book
        End Sub

        ''' <summary>
        ''' One cell ("B3"), or a comma list of cells and ranges ("A1,C1:D2").
        ''' </summary>
        Public Function Range(address As String) As Range
            Return New Range(_sheet, address, _book)
        End Function
    End Class
End Namespace
