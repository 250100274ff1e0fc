Option Strict On
Option Explicit On


Namespace My.Resources
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("zalmeno.happy.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AddQBoxFileError() As String
            Get
                Return ResourceManager.GetString("AddQBoxFileError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ApplicationTitle() As String
            Get
                Return ResourceManager.GetString("ApplicationTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property cmdConnect() As String
            Get
                Return ResourceManager.GetString("cmdConnect", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectingFailedText() As String
            Get
                Return ResourceManager.GetString("ConnectingFailedText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectingHeader() As String
            Get
                Return ResourceManager.GetString("ConnectingHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectingInvalidFunctype() As String
            Get
                Return ResourceManager.GetString("ConnectingInvalidFunctype", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ConnectingText() As String
            Get
                Return ResourceManager.GetString("ConnectingText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteAllPositive() As String
            Get
                Return ResourceManager.GetString("DeleteAllPositive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DeleteQBoxFileError() As String
            Get
                Return ResourceManager.GetString("DeleteQBoxFileError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property free() As String
            Get
                Return ResourceManager.GetString("free", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property info_BoxUsage() As String
            Get
                Return ResourceManager.GetString("info_BoxUsage", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InfoSheet() As String
            Get
                Return ResourceManager.GetString("InfoSheet", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblDelBoxT() As String
            Get
                Return ResourceManager.GetString("lblDelBoxT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblDelBoxT2() As String
            Get
                Return ResourceManager.GetString("lblDelBoxT2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblTestProgram() As String
            Get
                Return ResourceManager.GetString("lblTestProgram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblTestResult() As String
            Get
                Return ResourceManager.GetString("lblTestResult", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblUser() As String
            Get
                Return ResourceManager.GetString("lblUser", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseDaysOpen() As String
            Get
                Return ResourceManager.GetString("LicenseDaysOpen", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LicenseLimit() As String
            Get
                Return ResourceManager.GetString("LicenseLimit", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property linkHelp1() As String
            Get
                Return ResourceManager.GetString("linkHelp1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property linkHelp2() As String
            Get
                Return ResourceManager.GetString("linkHelp2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property linklblListDelete() As String
            Get
                Return ResourceManager.GetString("linklblListDelete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property linklblOK() As String
            Get
                Return ResourceManager.GetString("linklblOK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property linklblStart() As String
            Get
                Return ResourceManager.GetString("linklblStart", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property linklblStop() As String
            Get
                Return ResourceManager.GetString("linklblStop", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property listSampleResults_Delete() As String
            Get
                Return ResourceManager.GetString("listSampleResults_Delete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property listSampleTest_Positive() As String
            Get
                Return ResourceManager.GetString("listSampleTest_Positive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LostDongle() As String
            Get
                Return ResourceManager.GetString("LostDongle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lvwTherapiesColPrograms() As String
            Get
                Return ResourceManager.GetString("lvwTherapiesColPrograms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2001() As String
            Get
                Return ResourceManager.GetString("msgerror_2001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2002() As String
            Get
                Return ResourceManager.GetString("msgerror_2002", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2003() As String
            Get
                Return ResourceManager.GetString("msgerror_2003", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2004() As String
            Get
                Return ResourceManager.GetString("msgerror_2004", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2005() As String
            Get
                Return ResourceManager.GetString("msgerror_2005", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2006() As String
            Get
                Return ResourceManager.GetString("msgerror_2006", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2007() As String
            Get
                Return ResourceManager.GetString("msgerror_2007", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2008() As String
            Get
                Return ResourceManager.GetString("msgerror_2008", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2009() As String
            Get
                Return ResourceManager.GetString("msgerror_2009", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2010() As String
            Get
                Return ResourceManager.GetString("msgerror_2010", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2011() As String
            Get
                Return ResourceManager.GetString("msgerror_2011", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2012() As String
            Get
                Return ResourceManager.GetString("msgerror_2012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2013() As String
            Get
                Return ResourceManager.GetString("msgerror_2013", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2014() As String
            Get
                Return ResourceManager.GetString("msgerror_2014", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2015() As String
            Get
                Return ResourceManager.GetString("msgerror_2015", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2016() As String
            Get
                Return ResourceManager.GetString("msgerror_2016", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2017() As String
            Get
                Return ResourceManager.GetString("msgerror_2017", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2019() As String
            Get
                Return ResourceManager.GetString("msgerror_2019", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2020() As String
            Get
                Return ResourceManager.GetString("msgerror_2020", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2021() As String
            Get
                Return ResourceManager.GetString("msgerror_2021", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2022() As String
            Get
                Return ResourceManager.GetString("msgerror_2022", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2023() As String
            Get
                Return ResourceManager.GetString("msgerror_2023", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2024() As String
            Get
                Return ResourceManager.GetString("msgerror_2024", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2025() As String
            Get
                Return ResourceManager.GetString("msgerror_2025", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2026() As String
            Get
                Return ResourceManager.GetString("msgerror_2026", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2027() As String
            Get
                Return ResourceManager.GetString("msgerror_2027", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_2028() As String
            Get
                Return ResourceManager.GetString("msgerror_2028", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_3001() As String
            Get
                Return ResourceManager.GetString("msgerror_3001", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_3012() As String
            Get
                Return ResourceManager.GetString("msgerror_3012", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_service() As String
            Get
                Return ResourceManager.GetString("msgerror_service", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_UnexpectedException() As String
            Get
                Return ResourceManager.GetString("msgerror_UnexpectedException", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property msgerror_Unhandled() As String
            Get
                Return ResourceManager.GetString("msgerror_Unhandled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotEnoughSpaceLeft() As String
            Get
                Return ResourceManager.GetString("NotEnoughSpaceLeft", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenDocFileError1() As String
            Get
                Return ResourceManager.GetString("OpenDocFileError1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenQBoxFileError() As String
            Get
                Return ResourceManager.GetString("OpenQBoxFileError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenQBoxFileFilter() As String
            Get
                Return ResourceManager.GetString("OpenQBoxFileFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenQBoxFileInvalid() As String
            Get
                Return ResourceManager.GetString("OpenQBoxFileInvalid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenQBoxFileTitle() As String
            Get
                Return ResourceManager.GetString("OpenQBoxFileTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OpenQBoxFileVoid() As String
            Get
                Return ResourceManager.GetString("OpenQBoxFileVoid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PrintPreview() As String
            Get
                Return ResourceManager.GetString("PrintPreview", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_AdditionalComment() As String
            Get
                Return ResourceManager.GetString("program_AdditionalComment", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_Elements() As String
            Get
                Return ResourceManager.GetString("program_Elements", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_linkDelete_Text() As String
            Get
                Return ResourceManager.GetString("program_linkDelete_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_linkDelete_ToolTip() As String
            Get
                Return ResourceManager.GetString("program_linkDelete_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_linkOpen_Text() As String
            Get
                Return ResourceManager.GetString("program_linkOpen_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_linkOpen_ToolTip() As String
            Get
                Return ResourceManager.GetString("program_linkOpen_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_linkReset_Tooltip() As String
            Get
                Return ResourceManager.GetString("program_linkReset_Tooltip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_SampleCount_ToolTip() As String
            Get
                Return ResourceManager.GetString("program_SampleCount_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_Toggle_ToolTipWhenClosed() As String
            Get
                Return ResourceManager.GetString("program_Toggle_ToolTipWhenClosed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property program_Toggle_ToolTipWhenOpened() As String
            Get
                Return ResourceManager.GetString("program_Toggle_ToolTipWhenOpened", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProgramText() As String
            Get
                Return ResourceManager.GetString("ProgramText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReallyDeleteBox() As String
            Get
                Return ResourceManager.GetString("ReallyDeleteBox", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReallyDeleteProgram() As String
            Get
                Return ResourceManager.GetString("ReallyDeleteProgram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReplayQBoxFileNotPermitted() As String
            Get
                Return ResourceManager.GetString("ReplayQBoxFileNotPermitted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ResetTestbox() As String
            Get
                Return ResourceManager.GetString("ResetTestbox", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Serialnumber() As String
            Get
                Return ResourceManager.GetString("Serialnumber", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string100_ConnectingService() As String
            Get
                Return ResourceManager.GetString("string100_ConnectingService", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string101_ConnectedTipCaption() As String
            Get
                Return ResourceManager.GetString("string101_ConnectedTipCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string102_ConnectedTipText() As String
            Get
                Return ResourceManager.GetString("string102_ConnectedTipText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string103_NotConnectedTipCaption() As String
            Get
                Return ResourceManager.GetString("string103_NotConnectedTipCaption", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string104_NotConnectedTipText() As String
            Get
                Return ResourceManager.GetString("string104_NotConnectedTipText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string105_LinkHappyWebsite() As String
            Get
                Return ResourceManager.GetString("string105_LinkHappyWebsite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string106_RecoverFixPrograms() As String
            Get
                Return ResourceManager.GetString("string106_RecoverFixPrograms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string107_UrlMyBoxHelp1() As String
            Get
                Return ResourceManager.GetString("string107_UrlMyBoxHelp1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string108_UrlHappySite() As String
            Get
                Return ResourceManager.GetString("string108_UrlHappySite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string_AddProgram() As String
            Get
                Return ResourceManager.GetString("string_AddProgram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string_OpenInfoSite() As String
            Get
                Return ResourceManager.GetString("string_OpenInfoSite", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property string_UpdateConnection() As String
            Get
                Return ResourceManager.GetString("string_UpdateConnection", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property tooltip_lvwTherapies() As String
            Get
                Return ResourceManager.GetString("tooltip_lvwTherapies", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property txtHelp() As String
            Get
                Return ResourceManager.GetString("txtHelp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ZalmenoBox3() As String
            Get
                Return ResourceManager.GetString("ZalmenoBox3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ZalmenoBoxHappy() As String
            Get
                Return ResourceManager.GetString("ZalmenoBoxHappy", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ZalmenoBoxT() As String
            Get
                Return ResourceManager.GetString("ZalmenoBoxT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblConnectingFailed_LinkArea() As Global.System.Windows.Forms.LinkArea
            Get
                Return CType(ResourceManager.GetObject("lblConnectingFailed_LinkArea", resourceCulture), Global.System.Windows.Forms.LinkArea)
            End Get
        End Property

        Friend ReadOnly Property help() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("help", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Info() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Info", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Login16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Login16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NoWeb() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NoWeb", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Search16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Search16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Setting16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Setting16", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Web() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Web", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btndelete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btndelete", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnok() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnok", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnstart() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnstart", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property btnstop() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btnstop", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property qbox3() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("qbox3", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property qboxhappy_lock() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("qboxhappy_lock", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property quinthappy_logo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("quinthappy_logo", resourceCulture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
