Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Public Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ExcelImageConv.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  System.Drawing.Icon 型のローカライズされたリソースを検索します。
        '''</summary>
        Public ReadOnly Property AppIcon() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AppIcon", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        '''<summary>
        '''  .bmp という文字列を検索します。
        '''</summary>
        Public ReadOnly Property BMP_EXTENTION() As String
            Get
                Return ResourceManager.GetString("BMP_EXTENTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  .xlsx という文字列を検索します。
        '''</summary>
        Public ReadOnly Property EXCEL_EXTENTION() As String
            Get
                Return ResourceManager.GetString("EXCEL_EXTENTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  .gif という文字列を検索します。
        '''</summary>
        Public ReadOnly Property GIF_EXTENTION() As String
            Get
                Return ResourceManager.GetString("GIF_EXTENTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  .jpg という文字列を検索します。
        '''</summary>
        Public ReadOnly Property JPG_EXTENTION() As String
            Get
                Return ResourceManager.GetString("JPG_EXTENTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  .png という文字列を検索します。
        '''</summary>
        Public ReadOnly Property PNG_EXTENTION() As String
            Get
                Return ResourceManager.GetString("PNG_EXTENTION", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  .tif という文字列を検索します。
        '''</summary>
        Public ReadOnly Property TIFF_EXTENTION() As String
            Get
                Return ResourceManager.GetString("TIFF_EXTENTION", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
