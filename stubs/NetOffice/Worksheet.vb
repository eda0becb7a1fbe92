' Replacement for NetOffice and Excel: one worksheet held by ClosedXML.
Imports ClosedXML.Excel

Namespace ExcelApi

    Public Class Worksheet

        Private ReadOnly _sheet As IXLWorksheet

        Friend Sub New(sheet As IXLWorksheet)
            _sheet = sheet
        End Sub

        ''' <summary>
        ''' One cell ("B3"), or a comma list of cells and ranges ("A1,C1:D2").
        ''' </summary>
        Public Function Range(address As String) As Range
            Return New Range(_sheet.Ranges(address))
        End Function
    End Class
End Namespace
