' Replacement for NetOffice and Excel: the fill of a range's cells, read and written through EPPlus.
Imports OfficeOpenXml
Imports OfficeOpenXml.Style

Namespace ExcelApi

    Public Class Interior

        ''' <summary>
        ''' Excel's xlColorIndexNone, the ColorIndex of a cell without fill.
        ''' </summary>
        Private Const COLOR_INDEX_NONE As Integer = -4142
        Private Const WHITE As Integer = 16777215

        ''' <summary>
        ''' Excel's default 56-colour palette as RRGGBB: ColorIndex 1 to 56, indexed colours 8 to 63.
        ''' </summary>
        Private Shared ReadOnly PALETTE As Integer() = {
            &H0, &HFFFFFF, &HFF0000, &HFF00, &HFF, &HFFFF00, &HFF00FF, &HFFFF,
            &H800000, &H8000, &H80, &H808000, &H800080, &H8080, &HC0C0C0, &H808080,
            &H9999FF, &H993366, &HFFFFCC, &HCCFFFF, &H660066, &HFF8080, &H66CC, &HCCCCFF,
            &H80, &HFF00FF, &HFFFF00, &HFFFF, &H800080, &H800000, &H8080, &HFF,
            &HCCFF, &HCCFFFF, &HCCFFCC, &HFFFF99, &H99CCFF, &HFF99CC, &HCC99FF, &HFFCC99,
            &H3366FF, &H33CCCC, &H99CC00, &HFFCC00, &HFF9900, &HFF6600, &H666699, &H969696,
            &H3366, &H339966, &H3300, &H333300, &H993300, &H993366, &H333399, &H333333}

        Private ReadOnly _cells As ExcelRange
        Private ReadOnly _book As Workbook

        Friend Sub New(cells As ExcelRange, book As Workbook)
            _cells = cells
            _book = book
        End Sub

        ''' <summary>
        ''' The fill of the first cell, packed as Excel packs it: R + G*256 + B*65536. A cell without
        ''' fill reads as white. Setting fills every cell of the range.
        ''' </summary>
        Public Property Color As Object
            Get
                Dim c As System.Drawing.Color? = FillColor()
                If Not c.HasValue Then
                    Return WHITE
                End If
                Return c.Value.R + c.Value.G * 256 + c.Value.B * 65536
            End Get
            Set(value As Object)
                Dim packed As Integer = CInt(value)
                Dim fill As ExcelFill = _cells.Style.Fill
                fill.PatternType = ExcelFillStyle.Solid
                fill.BackgroundColor.SetColor(System.Drawing.Color.FromArgb(packed Mod 256, (packed \ 256) Mod 256, (packed \ 65536) Mod 256))
            End Set
        End Property

        ''' <summary>
        ''' xlColorIndexNone for a cell without fill, else the 1-based index of the nearest colour of
        ''' Excel's default 56-colour palette.
        ''' </summary>
        Public ReadOnly Property ColorIndex As Object
            Get
                Dim c As System.Drawing.Color? = FillColor()
                If Not c.HasValue Then
                    Return COLOR_INDEX_NONE
                End If
                Dim best As Integer = 1
                Dim bestDistance As Integer = Integer.MaxValue
                For index As Integer = 1 To 56
                    Dim p As System.Drawing.Color = FromRgb(PALETTE(index - 1))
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
        ''' the workbook's theme, with their tint; indexed colours through the default palette, whose
        ''' indexes 0 to 7 repeat 8 to 15.
        ''' </summary>
        Private Function FillColor() As System.Drawing.Color?
            Dim fill As ExcelFill = _cells.Style.Fill
            If fill.PatternType = ExcelFillStyle.None Then
                Return Nothing
            End If
            Dim source As ExcelColor = fill.BackgroundColor
            If source.Rgb <> "" Then
                Return FromHex(source.Rgb)
            End If
            If source.Theme <> "" Then
                Return ApplyTint(_book.ThemeColor(CInt(source.Theme)), CDbl(source.Tint))
            End If
            Return FromRgb(PALETTE(If(source.Indexed < 8, source.Indexed, source.Indexed - 8)))
        End Function

        ''' <summary>
        ''' An opaque colour from RRGGBB or AARRGGBB hex digits, as the workbook parts write them.
        ''' </summary>
        Friend Shared Function FromHex(hex As String) As System.Drawing.Color
            Return FromRgb(Convert.ToInt32(hex, 16))
        End Function

        Private Shared Function FromRgb(rgb As Integer) As System.Drawing.Color
            Return System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(rgb))
        End Function

        ''' <summary>
        ''' Excel's tint: a negative tint darkens the lightness by that share, a positive one lightens
        ''' it by that share of what is left to white.
        ''' </summary>
        Private Shared Function ApplyTint(c As System.Drawing.Color, tint As Double) As System.Drawing.Color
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
            Return System.Drawing.Color.FromArgb(channel(h + 1 / 3), channel(h), channel(h - 1 / 3))
        End Function
    End Class
End Namespace
