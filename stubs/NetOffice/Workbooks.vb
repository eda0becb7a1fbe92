' Replacement for NetOffice and Excel: opens and creates .xlsx workbooks through ClosedXML.
Imports ClosedXML.Excel

Namespace ExcelApi

    Public Class Workbooks

        ''' <summary>
        ''' A new workbook with one sheet.
        ''' </summary>
        Public Function Add() As Workbook
            Dim book As New XLWorkbook()
            book.AddWorksheet("Sheet1")
            Return New Workbook(book)
        End Function

        Public Function Open(fileName As String) As Workbook
            Return New Workbook(New XLWorkbook(fileName))
        End Function
    End Class
End Namespace
