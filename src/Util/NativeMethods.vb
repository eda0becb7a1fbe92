Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace Util
''' <summary>
''' Windows API calls for icons and the taskbar.
''' </summary>
Public NotInheritable Class NativeMethods

    Private Const SHGSI_ICON As UInteger = &H100
    Private Const SHGSI_LARGEICON As UInteger = &H0

    ''' <summary>
    ''' Stock icons of the shell (SHGetStockIconInfo).
    ''' </summary>
    Public Enum SHSTOCKICONID As UInteger
        SIID_ERROR = 80
    End Enum

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Private Structure SHSTOCKICONINFO
        Public cbSize As UInteger
        Public hIcon As IntPtr
        Public iSysIconIndex As Integer
        Public iIcon As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public szPath As String
    End Structure

    <DllImport("shell32.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function SHGetStockIconInfo(siid As SHSTOCKICONID, uFlags As UInteger, ByRef psii As SHSTOCKICONINFO) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Shared Function DestroyIcon(hIcon As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    <DllImport("gdi32.dll")>
    Private Shared Function DeleteObject(hObject As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

    Private Sub New()
    End Sub

    ''' <summary>
    ''' A WPF image of the bitmap. The GDI bitmap made on the way is freed.
    ''' </summary>
    Public Shared Function GetImageSource(bmp As Bitmap) As ImageSource
        Dim hBitmap As IntPtr = bmp.GetHbitmap()
        Try
            Return System.Windows.Interop.Imaging.CreateBitmapSourceFromHBitmap(hBitmap, IntPtr.Zero, Int32Rect.Empty, BitmapSizeOptions.FromEmptyOptions())
        Finally
            DeleteObject(hBitmap)
        End Try
    End Function

    ''' <summary>
    ''' True where the taskbar progress API exists: Windows 7 (6.1) and later.
    ''' </summary>
    Public Shared Function IsWindowsTaskbarSupported() As Boolean
        Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version >= New Version(6, 1)
    End Function

    ''' <summary>
    ''' The shell's large stock icon. Throws with NativeMethodsErrorGetIcon when it can't be had.
    ''' </summary>
    Public Shared Function GetLargeIcon(id As SHSTOCKICONID) As Icon
        Dim info As New SHSTOCKICONINFO()
        info.cbSize = CUInt(Marshal.SizeOf(GetType(SHSTOCKICONINFO)))
        If SHGetStockIconInfo(id, SHGSI_ICON Or SHGSI_LARGEICON, info) <> 0 OrElse info.hIcon = IntPtr.Zero Then
            Throw New InvalidOperationException(My.Resources.ApplicationResource.NativeMethodsErrorGetIcon)
        End If
        Try
            Return DirectCast(Icon.FromHandle(info.hIcon).Clone(), Icon)
        Finally
            DestroyIcon(info.hIcon)
        End Try
    End Function
End Class
End Namespace
