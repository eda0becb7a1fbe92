' Replacement for NetOffice and Excel: one .xlsx workbook held by EPPlus.
Imports System.IO
Imports System.IO.Packaging
Imports System.Xml.Linq
Imports OfficeOpenXml

Namespace ExcelApi

    Public Class Workbook
        Implements IDisposable

        Private Const OFFICE_DOCUMENT As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"
        Private Const THEME As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/theme"
        Private Const DRAWING_ML As String = "http://schemas.openxmlformats.org/drawingml/2006/main"

        Private ReadOnly _package As ExcelPackage
        Private _themeColors As List(Of System.Drawing.Color)

        Friend Sub New(package As ExcelPackage)
            _package = package
        End Sub

        ''' <summary>
        ''' The sheet at a 1-based position.
        ''' </summary>
        Public ReadOnly Property Worksheets(index As Integer) As Worksheet
            Get
                Return New Worksheet(_package.Workbook.Worksheets(index), Me)
            End Get
        End Property

        ''' <summary>
        ''' Saves to the file the workbook was opened from or last saved as.
        ''' </summary>
        Public Sub Save()
            _package.Save()
        End Sub

        Public Sub SaveAs(fileName As String)
            _package.SaveAs(New FileInfo(fileName))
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
            _package.Dispose()
        End Sub

        ''' <summary>
        ''' The colour of a theme index as cells name it (0 lt1, 1 dk1, 2 lt2, 3 dk2, 4 to 9 accent1
        ''' to accent6, 10 hlink, 11 folHlink), from the theme part of the workbook's file.
        ''' </summary>
        Friend Function ThemeColor(index As Integer) As System.Drawing.Color
            If _themeColors Is Nothing Then
                _themeColors = New List(Of System.Drawing.Color)()
                Using file As Package = Package.Open(_package.File.FullName, FileMode.Open, FileAccess.Read)
                    Dim bookUri As Uri = PackUriHelper.ResolvePartUri(New Uri("/", UriKind.Relative), file.GetRelationshipsByType(OFFICE_DOCUMENT).First().TargetUri)
                    Dim themeUri As Uri = PackUriHelper.ResolvePartUri(bookUri, file.GetPart(bookUri).GetRelationshipsByType(THEME).First().TargetUri)
                    Dim themeXml As XDocument = XDocument.Load(file.GetPart(themeUri).GetStream())
                    ' The scheme lists dk1, lt1, dk2, lt2, accent1 to accent6, hlink, folHlink.
                    For Each slot As XElement In themeXml.Descendants(XName.Get("clrScheme", DRAWING_ML)).First().Elements()
                        Dim c As XElement = slot.Elements().First()
                        _themeColors.Add(Interior.FromHex(If(c.Attribute("lastClr"), c.Attribute("val")).Value))
                    Next
                End Using
            End If
            Return _themeColors(If(index < 4, index Xor 1, index))
        End Function
    End Class
End Namespace
