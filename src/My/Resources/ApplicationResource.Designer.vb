Namespace My.Resources
    
    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Class ApplicationResource

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ExcelImageConv.ApplicationResource", GetType(ApplicationResource).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property AboutDialogWindowAbout() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindowAbout", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property AboutDialogWindowCloseButton() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindowCloseButton", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property AboutDialogWindowGroupBoxExcelImageConvTitle() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindowGroupBoxExcelImageConvTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property AboutDialogWindowGroupBoxNetOfficeTitle() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindowGroupBoxNetOfficeTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property AboutDialogWindowThisLicense() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindowThisLicense", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property AboutDialogWindowTitle() As String
            Get
                Return ResourceManager.GetString("AboutDialogWindowTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property BmpCamvasFIleIsBottomUp() As String
            Get
                Return ResourceManager.GetString("BmpCamvasFIleIsBottomUp", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property BmpCamvasNot24bitColor() As String
            Get
                Return ResourceManager.GetString("BmpCamvasNot24bitColor", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ConvertExcelReadBMP() As String
            Get
                Return ResourceManager.GetString("ConvertExcelReadBMP", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ConvertExcelWriteExcel() As String
            Get
                Return ResourceManager.GetString("ConvertExcelWriteExcel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ConvertProcessing() As String
            Get
                Return ResourceManager.GetString("ConvertProcessing", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ConvertSaving() As String
            Get
                Return ResourceManager.GetString("ConvertSaving", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ConvertSavingFormatError() As String
            Get
                Return ResourceManager.GetString("ConvertSavingFormatError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ConvertSuccess() As String
            Get
                Return ResourceManager.GetString("ConvertSuccess", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ExcelCanvasNetOfficeCreateError() As String
            Get
                Return ResourceManager.GetString("ExcelCanvasNetOfficeCreateError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ExcelCanvasNetOfficeDeleteError() As String
            Get
                Return ResourceManager.GetString("ExcelCanvasNetOfficeDeleteError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property ExcelCanvasNetOfficeNoSupport() As String
            Get
                Return ResourceManager.GetString("ExcelCanvasNetOfficeNoSupport", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowCancelConvert() As String
            Get
                Return ResourceManager.GetString("MainWindowCancelConvert", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowCheckHight() As String
            Get
                Return ResourceManager.GetString("MainWindowCheckHight", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowCheckSize() As String
            Get
                Return ResourceManager.GetString("MainWindowCheckSize", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowCheckWidth() As String
            Get
                Return ResourceManager.GetString("MainWindowCheckWidth", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowCMAbout() As String
            Get
                Return ResourceManager.GetString("MainWindowCMAbout", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowCMExit() As String
            Get
                Return ResourceManager.GetString("MainWindowCMExit", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowCMHelp() As String
            Get
                Return ResourceManager.GetString("MainWindowCMHelp", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowComplete() As String
            Get
                Return ResourceManager.GetString("MainWindowComplete", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowGuideFrom() As String
            Get
                Return ResourceManager.GetString("MainWindowGuideFrom", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowGuideFromButton() As String
            Get
                Return ResourceManager.GetString("MainWindowGuideFromButton", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowGuideTo() As String
            Get
                Return ResourceManager.GetString("MainWindowGuideTo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowHowToUse() As String
            Get
                Return ResourceManager.GetString("MainWindowHowToUse", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowHowToUseButton() As String
            Get
                Return ResourceManager.GetString("MainWindowHowToUseButton", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowInputOutputError() As String
            Get
                Return ResourceManager.GetString("MainWindowInputOutputError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowManyPixcels() As String
            Get
                Return ResourceManager.GetString("MainWindowManyPixcels", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowNoInputFile() As String
            Get
                Return ResourceManager.GetString("MainWindowNoInputFile", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowNotSeleted() As String
            Get
                Return ResourceManager.GetString("MainWindowNotSeleted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowOpenHelpError() As String
            Get
                Return ResourceManager.GetString("MainWindowOpenHelpError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowOpenHelpURL() As String
            Get
                Return ResourceManager.GetString("MainWindowOpenHelpURL", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowProgress() As String
            Get
                Return ResourceManager.GetString("MainWindowProgress", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowProgressButtonCancel() As String
            Get
                Return ResourceManager.GetString("MainWindowProgressButtonCancel", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowProgressButtonStart() As String
            Get
                Return ResourceManager.GetString("MainWindowProgressButtonStart", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowReadDialogExt() As String
            Get
                Return ResourceManager.GetString("MainWindowReadDialogExt", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowReadDialogTitle() As String
            Get
                Return ResourceManager.GetString("MainWindowReadDialogTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowSaveDialogExt() As String
            Get
                Return ResourceManager.GetString("MainWindowSaveDialogExt", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowSaveDialogTitle() As String
            Get
                Return ResourceManager.GetString("MainWindowSaveDialogTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowSettingExpander() As String
            Get
                Return ResourceManager.GetString("MainWindowSettingExpander", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowSettingHeight() As String
            Get
                Return ResourceManager.GetString("MainWindowSettingHeight", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowSettingTitle() As String
            Get
                Return ResourceManager.GetString("MainWindowSettingTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowSettingToolTip() As String
            Get
                Return ResourceManager.GetString("MainWindowSettingToolTip", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowSettingWidth() As String
            Get
                Return ResourceManager.GetString("MainWindowSettingWidth", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MainWindowTitle() As String
            Get
                Return ResourceManager.GetString("MainWindowTitle", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MessageboxCaution() As String
            Get
                Return ResourceManager.GetString("MessageboxCaution", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MessageboxInfo() As String
            Get
                Return ResourceManager.GetString("MessageboxInfo", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property MessageboxQuestion() As String
            Get
                Return ResourceManager.GetString("MessageboxQuestion", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property NativeMethodsErrorGetIcon() As String
            Get
                Return ResourceManager.GetString("NativeMethodsErrorGetIcon", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property NetOfficeExcelException() As String
            Get
                Return ResourceManager.GetString("NetOfficeExcelException", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property PictureModelFromSizeZero() As String
            Get
                Return ResourceManager.GetString("PictureModelFromSizeZero", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property UnhandledErrorWindowClipBoard() As String
            Get
                Return ResourceManager.GetString("UnhandledErrorWindowClipBoard", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property UnhandledErrorWindowEnd() As String
            Get
                Return ResourceManager.GetString("UnhandledErrorWindowEnd", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property UnhandledErrorWindowMessage() As String
            Get
                Return ResourceManager.GetString("UnhandledErrorWindowMessage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  ローカライズされた文字列を検索します。
        '''</summary>
        Public Shared ReadOnly Property UnhandledErrorWindowTitle() As String
            Get
                Return ResourceManager.GetString("UnhandledErrorWindowTitle", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
