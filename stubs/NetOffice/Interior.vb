' Replacement for NetOffice and Excel: the fill of a range's cells, read and written through ClosedXML.
Imports ClosedXML.Excel

Namespace ExcelApi

    Public Class Interior

        ''' <summary>
        ''' Excel's xlColorIndexNone, the ColorIndex of a cell without fill.
        ''' </summary>
        Private Const COLOR_INDEX_NONE As Integer = -4142
        Private Const WHITE As Integer = 16777215

        Private ReadOnly _ranges As IXLRanges

        Friend Sub New(ranges As IXLRanges)
            _ranges = ranges
        End Sub

        ''' <summary>
        ''' The fill of the first cell, packed as Excel packs it: R + G*256 + B*65536. A cell without
        ''' fill reads as white. Setting fills every cell of the range.
        ''' </summary>
        Public Property Color As Object
            Get
                Dim c As Drawing.Color? = FillColor()
                If Not c.HasValue Then
                    Return WHITE
                End If
                Return c.Value.R + c.Value.G * 256 + c.Value.B * 65536
            End Get
            Set(value As Object)
                Dim packed As Integer = CInt(value)
                _ranges.Style.Fill.BackgroundColor = XLColor.FromArgb(packed Mod 256, (packed \ 256) Mod 256, (packed \ 65536) Mod 256)
            End Set
        End Property

        ''' <summary>
        ''' xlColorIndexNone for a cell without fill, else the 1-based index of the nearest colour of
        ''' Excel's default 56-colour palette (ClosedXML's indexed colours 8 to 63).
        ''' </summary>
        Public ReadOnly Property ColorIndex As Object
            Get
                Dim c As Drawing.Color? = FillColor()
                If Not c.HasValue Then
                    Return COLOR_INDEX_NONE
                End If
                Dim best As Integer = 1
                Dim bestDistance As Integer = Integer.MaxValue
                For index As Integer = 1 To 56
                    Dim p As Drawing.Color = XLColor.IndexedColors(index + 7).Color
                    Dim distance As Integer = (CInt(p.R) - c.Value.R) ^ 2 + (CInt(p.G) - c.Value.G) ^ 2 + (CInt(p.B) - c.Value.B) ^ 2
                    If distance < bestDistance Then
                        best = index
                        bestDistance = distance
                    End If
                Next
                Return best
            End Get
        End Property

        ''' <summary>
        ''' The first cell's fill colour, or Nothing where it has none. Theme colours resolve through
        ''' the workbook's theme, with their tint.
        ''' </summary>
        Private Function FillColor() As Drawing.Color?
            Dim cell As IXLCell = _ranges.First().FirstCell()
            Dim fill As IXLFill = cell.Style.Fill
            If fill.PatternType = XLFillPatternValues.None Then
                Return Nothing
            End If
            Dim source As XLColor = fill.BackgroundColor
            If source.ColorType = XLColorType.Theme Then
                Dim baseColor As Drawing.Color = cell.Worksheet.Workbook.Theme.ResolveThemeColor(source.ThemeColor).Color
                Return ApplyTint(baseColor, source.ThemeTint)
            End If
            Return source.Color
        End Function

        ''' <summary>
        ''' Excel's tint: a negative tint darkens the lightness by that share, a positive one lightens
        ''' it by that share of what is left to white.
        ''' </summary>
        Private Shared Function ApplyTint(c As Drawing.Color, tint As Double) As Drawing.Color
            If tint = 0 Then
                Return c
            End If
            Dim l As Double = c.GetBrightness()
            l = If(tint < 0, l * (1 + tint), l * (1 - tint) + tint)
            Dim s As Double = c.GetSaturation()
            Dim q As Double = If(l < 0.5, l * (1 + s), l + s - l * s)
            Dim p As Double = 2 * l - q
            Dim h As Double = c.GetHue() / 360
            Dim channel = Function(t As Double) As Integer
                              t = t - Math.Floor(t)
                              Dim v As Double
                              If t < 1 / 6 Then
                                  v = p + (q - p) * 6 * t
                              ElseIf t < 1 / 2 Then
                                  v = q
                              ElseIf t < 2 / 3 Then
                                  v = p + (q - p) * (2 / 3 - t) * 6
                              Else
                                  v = p
                              End If
                              Return CInt(Math.Round(v * 255))
                          End Function
            Return Drawing.Color.FromArgb(channel(h + 1 / 3), channel(h), channel(h - 1 / 3))
        End Function
    End Class
End Namespace
