' Replacement for NetOffice and Excel: opens and creates .xlsx workbooks through EPPlus.
Imports System.IO
Imports OfficeOpenXml

Namespace ExcelApi

    Public Class Workbooks

        ''' <summary>
        ''' A new workbook with one sheet.
        ''' </summary>
        Public Function Add() As Workbook
            Dim package As New ExcelPackage()
            package.Workbook.Worksheets.Add("Sheet1")
            Return New Workbook(package)
        End Function

        Public Function Open(fileName As String) As Workbook
            Return New Workbook(New ExcelPackage(New FileInfo(fileName)))
        End Function
    End Class
End Namespace
