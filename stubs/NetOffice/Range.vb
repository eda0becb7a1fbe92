' Replacement for NetOffice and Excel: the cells of one Range call, held by ClosedXML.
Imports ClosedXML.Excel

Namespace ExcelApi

    Public Class Range
        Implements IDisposable

        Private ReadOnly _ranges As IXLRanges

        Friend Sub New(ranges As IXLRanges)
            _ranges = ranges
            Interior = New Interior(ranges)
        End Sub

        Public ReadOnly Property Interior As Interior

        ''' <summary>
        ''' Width of every column the range touches, in characters as Excel counts them.
        ''' </summary>
        Public WriteOnly Property ColumnWidth As Object
            Set(value As Object)
                For Each r As IXLRange In _ranges
                    r.Worksheet.Columns(r.RangeAddress.FirstAddress.ColumnNumber, r.RangeAddress.LastAddress.ColumnNumber).Width = CDbl(value)
                Next
            End Set
        End Property

        ''' <summary>
        ''' Height of every row the range touches, in points.
        ''' </summary>
        Public WriteOnly Property RowHeight As Object
            Set(value As Object)
                For Each r As IXLRange In _ranges
                    r.Worksheet.Rows(r.RangeAddress.FirstAddress.RowNumber, r.RangeAddress.LastAddress.RowNumber).Height = CDbl(value)
                Next
            End Set
        End Property

        ''' <summary>
        ''' ClosedXML holds no handle per range, so there is nothing to release.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
