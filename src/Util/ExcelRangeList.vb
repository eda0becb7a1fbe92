Imports System.Text

Namespace Util
''' <summary>
''' Cell addresses gathered into comma lists for Worksheet.Range. Excel takes a range text of at
''' most 255 characters, so the addresses are split into lists that each stay within that.
''' </summary>
Public Class ExcelRangeList

    Private Const MAX_LENGTH As Integer = 255

    Private ReadOnly _splits As New List(Of StringBuilder)()
    Private ReadOnly _cellCounts As New List(Of Integer)()
    Private _returenCellCount As Integer

    Public Sub Add(address As String)
        Dim last As Integer = _splits.Count - 1
        If last < 0 OrElse _splits(last).Length + 1 + address.Length > MAX_LENGTH Then
            _splits.Add(New StringBuilder(address))
            _cellCounts.Add(1)
        Else
            _splits(last).Append(","c).Append(address)
            _cellCounts(last) += 1
        End If
    End Sub

    Public ReadOnly Property SplitCount As Integer
        Get
            Return _splits.Count
        End Get
    End Property

    ''' <summary>
    ''' The number of cells in the split that ToString returned last.
    ''' </summary>
    Public ReadOnly Property ReturenCellCount As Integer
        Get
            Return _returenCellCount
        End Get
    End Property

    ''' <summary>
    ''' The range text of one split, such as "A1,C1,B2".
    ''' </summary>
    Public Overloads Function ToString(index As Integer) As String
        _returenCellCount = _cellCounts(index)
        Return _splits(index).ToString()
    End Function
End Class
End Namespace
