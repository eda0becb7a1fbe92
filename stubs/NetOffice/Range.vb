' Replacement for NetOffice and Excel: the cells of one Range call, held by EPPlus.
Imports OfficeOpenXml

Namespace ExcelApi

    Public Class Range
        Implements IDisposable

        ''' <summary>
        ''' What a file's column width holds beyond the characters shown: the cell's padding, about 5
        ''' pixels at the default font's 7-pixel digits, as other .xlsx writers (ClosedXML's
        ''' ColumnWidthOffset) put it. EPPlus writes its Width to the file as it is given.
        ''' </summary>
        Private Const WIDTH_PADDING As Double = 0.710625

        Private ReadOnly _sheet As ExcelWorksheet
        Private ReadOnly _address As String

        Friend Sub New(sheet As ExcelWorksheet, address As String, book As Workbook)
            _sheet = sheet
            _address = address
            Interior = New Interior(sheet.Cells(address), book)
        End Sub

        Public ReadOnly Property Interior As Interior

        ''' <summary>
        ''' Width of every column the range touches, in characters as Excel counts them.
        ''' </summary>
        Public WriteOnly Property ColumnWidth As Object
            Set(value As Object)
                For Each part As ExcelAddressBase In Parts()
                    For column As Integer = part.Start.Column To part.End.Column
                        _sheet.Column(column).Width = CDbl(value) + WIDTH_PADDING
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' Height of every row the range touches, in points.
        ''' </summary>
        Public WriteOnly Property RowHeight As Object
            Set(value As Object)
                For Each part As ExcelAddressBase In Parts()
                    For row As Integer = part.Start.Row To part.End.Row
                        _sheet.Row(row).Height = CDbl(value)
                    Next
                Next
            End Set
        End Property

        Private Function Parts() As IEnumerable(Of ExcelAddressBase)
            Return _address.Split(","c).Select(Function(part) New ExcelAddressBase(part))
        End Function

        ''' <summary>
        ''' EPPlus holds no handle per range, so there is nothing to release.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
