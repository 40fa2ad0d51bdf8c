Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class upgrades_default_aspx
    Inherits Global.upgrades_Default

    Private Shared __initialized As Boolean

    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/upgrades/Default.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/upgrades/Default.aspx"
            dependencies(1) = "~/upgrades/Default.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As HtmlLink
        Dim link As New HtmlLink()
        link.Href = "~/App_Themes/stylesheet-8000.css"
        DirectCast(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(link, IAttributeAccessor).SetAttribute("type", "text/css")
        Return link
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As HtmlTitle
        Dim title As New HtmlTitle()
        Return title
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControllitHead() As Literal
        Dim ctrl As New Literal()
        litHead = ctrl
        ctrl.ID = "litHead"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlRadCodeBlock1() As Telerik.Web.UI.RadCodeBlock
        Dim ctrl As New Telerik.Web.UI.RadCodeBlock()
        RadCodeBlock1 = ctrl
        ctrl.ID = "RadCodeBlock1"
        ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderRadCodeBlock1))
        Return ctrl
    End Function

    Private Sub __RenderRadCodeBlock1(__w As HtmlTextWriter, parameterContainer As Control)
        __w.Write(vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "   " & vbCrLf & "    function cancelUpgrade() {" & vbCrLf & "        var NavFrom = '")
        __w.Write(HttpUtility.JavaScriptStringEncode(Request.QueryString("NavFrom")))
        Me.WriteUTF8ResourceString(__w, 0, 328, True)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlHead1() As HtmlHead
        Dim head As New HtmlHead("head")
        Head1 = head
        head.ID = "Head1"
        Dim link As HtmlLink = __BuildControl__control2()
        Dim title As HtmlTitle
        Dim literal As Literal
        Dim codeBlock As Telerik.Web.UI.RadCodeBlock
        Dim parser As IParserAccessor = head
        parser.AddParsedSubObject(link)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/jquery-1.9.1.min.js""></script>" & vbCrLf & "<script type=""text/javascript"" src=""/App_JScript/cs_library-8136.min.js""></script>" & vbCrLf & "    "))
        title = __BuildControl__control3()
        parser.AddParsedSubObject(title)
        literal = __BuildControllitHead()
        parser.AddParsedSubObject(literal)
        codeBlock = __BuildControlRadCodeBlock1()
        parser.AddParsedSubObject(codeBlock)
        Return head
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
        Dim ctrl As New Telerik.Web.UI.RadScriptManager()
        RadScriptManager1 = ctrl
        ctrl.ID = "RadScriptManager1"
        ctrl.AsyncPostBackTimeout = 3600
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
        Dim ctrl As New Telerik.Web.UI.RadAjaxManager()
        RadAjaxManager1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadAjaxManager1"
        DirectCast(ctrl, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage2() As Image
        Dim ctrl As New Image()
        Image2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image2"
        ctrl.ImageUrl = "~/images/black-upgrade-16.png"
        ctrl.ImageAlign = ImageAlign.Baseline
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlCurrentBuildLabel() As Label
        Dim ctrl As New Label()
        CurrentBuildLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CurrentBuildLabel"
        ctrl.Text = ""
        ctrl.Font.Bold = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlAvailableBuildLabel() As Label
        Dim ctrl As New Label()
        AvailableBuildLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "AvailableBuildLabel"
        ctrl.Text = ""
        ctrl.Font.Bold = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlBuildNosDiv() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        BuildNosDiv = div
        div.ID = "BuildNosDiv"
        Dim currentLabel, availableLabel As Label
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        Current Build:&nbsp;"))
        currentLabel = __BuildControlCurrentBuildLabel()
        parser.AddParsedSubObject(currentLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        &nbsp;&nbsp;&nbsp;" & vbCrLf & "                        Latest Build Available:&nbsp;"))
        availableLabel = __BuildControlAvailableBuildLabel()
        parser.AddParsedSubObject(availableLabel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <br /><br />" & vbCrLf & "                    "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage1() As Image
        Dim ctrl As New Image()
        Image1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image1"
        ctrl.ImageUrl = "~/images/red-info-16.png"
        ctrl.ImageAlign = ImageAlign.AbsBottom
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlCheckNewBuildButton() As LinkButton
        Dim ctrl As New LinkButton()
        CheckNewBuildButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CheckNewBuildButton"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        ctrl.OnClientClick = "document.location.href='checknewbuild.aspx'; return false;"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Check for New Builds"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMaintenanceButton3() As LinkButton
        Dim ctrl As New LinkButton()
        MaintenanceButton3 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MaintenanceButton3"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Enable Maintenance Mode"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLatestBuildDiv() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        LatestBuildDiv = div
        div.ID = "LatestBuildDiv"
        Dim infoImage As Image
        Dim checkButton, maintenanceButton As LinkButton
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        infoImage = __BuildControlImage1()
        parser.AddParsedSubObject(infoImage)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(328, 713, True))
        checkButton = __BuildControlCheckNewBuildButton()
        parser.AddParsedSubObject(checkButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        maintenanceButton = __BuildControlMaintenanceButton3()
        parser.AddParsedSubObject(maintenanceButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage4() As Image
        Dim ctrl As New Image()
        Image4 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image4"
        ctrl.ImageUrl = "~/images/red-info-16.png"
        ctrl.ImageAlign = ImageAlign.AbsBottom
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLinkButton1() As LinkButton
        Dim ctrl As New LinkButton()
        LinkButton1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LinkButton1"
        ctrl.CssClass = "stLink2"
        ctrl.OnClientClick = "cancelUpgrade(); return false;"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Return to Passwordstate"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlSettingsDiv() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        SettingsDiv = div
        div.ID = "SettingsDiv"
        Dim infoImage As Image
        Dim returnButton As LinkButton
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        infoImage = __BuildControlImage4()
        parser.AddParsedSubObject(infoImage)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1041, 292, True))
        returnButton = __BuildControlLinkButton1()
        parser.AddParsedSubObject(returnButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage3() As Image
        Dim ctrl As New Image()
        Image3 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image3"
        ctrl.ImageUrl = "~/images/red-info-16.png"
        ctrl.ImageAlign = ImageAlign.AbsBottom
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlCancelUpgradeButton() As LinkButton
        Dim ctrl As New LinkButton()
        CancelUpgradeButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CancelUpgradeButton"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        ctrl.OnClientClick = "cancelUpgrade(); return false;"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Cancel Upgrade"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMaintenanceButton1() As LinkButton
        Dim ctrl As New LinkButton()
        MaintenanceButton1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MaintenanceButton1"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Enable Maintenance Mode"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlCheckNewBuildButton3() As LinkButton
        Dim ctrl As New LinkButton()
        CheckNewBuildButton3 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CheckNewBuildButton3"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        ctrl.OnClientClick = "document.location.href='checknewbuild.aspx'; return false;"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Check for New Builds"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlBeginUpgradeButton() As LinkButton
        Dim ctrl As New LinkButton()
        BeginUpgradeButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "BeginUpgradeButton"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        ctrl.OnClientClick = "UpdateButtonLabel();"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Begin Upgrade"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlBeginUpgradeDiv() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        BeginUpgradeDiv = div
        div.ID = "BeginUpgradeDiv"
        Dim infoImage As Image
        Dim cancelButton, maintenanceButton, checkButton, beginButton As LinkButton
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1333, 442, True))
        infoImage = __BuildControlImage3()
        parser.AddParsedSubObject(infoImage)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1775, 574, True))
        cancelButton = __BuildControlCancelUpgradeButton()
        parser.AddParsedSubObject(cancelButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        maintenanceButton = __BuildControlMaintenanceButton1()
        parser.AddParsedSubObject(maintenanceButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        checkButton = __BuildControlCheckNewBuildButton3()
        parser.AddParsedSubObject(checkButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        beginButton = __BuildControlBeginUpgradeButton()
        parser.AddParsedSubObject(beginButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage5() As Image
        Dim ctrl As New Image()
        Image5 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image5"
        ctrl.ImageUrl = "~/images/red-info-16.png"
        ctrl.ImageAlign = ImageAlign.AbsBottom
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlCheckNewBuildButton2() As LinkButton
        Dim ctrl As New LinkButton()
        CheckNewBuildButton2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CheckNewBuildButton2"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        ctrl.OnClientClick = "document.location.href='checknewbuild.aspx'; return false;"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Check for New Builds"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlManualDownloadDiv1() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        ManualDownloadDiv1 = div
        div.ID = "ManualDownloadDiv1"
        Dim infoImage As Image
        Dim checkButton As LinkButton
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        infoImage = __BuildControlImage5()
        parser.AddParsedSubObject(infoImage)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2349, 1088, True))
        checkButton = __BuildControlCheckNewBuildButton2()
        parser.AddParsedSubObject(checkButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        <br /><br />" & vbCrLf & "                    "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlImage6() As Image
        Dim ctrl As New Image()
        Image6 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image6"
        ctrl.ImageUrl = "~/images/red-info-16.png"
        ctrl.ImageAlign = ImageAlign.AbsBottom
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlLinkButton3() As LinkButton
        Dim ctrl As New LinkButton()
        LinkButton3 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LinkButton3"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        ctrl.OnClientClick = "cancelUpgrade(); return false;"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Cancel Upgrade"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMaintenanceButton2() As LinkButton
        Dim ctrl As New LinkButton()
        MaintenanceButton2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MaintenanceButton2"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Enabled Maintenance Mode"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlBeginUpgradeButton2() As LinkButton
        Dim ctrl As New LinkButton()
        BeginUpgradeButton2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "BeginUpgradeButton2"
        ctrl.CssClass = "stLink2"
        ctrl.CausesValidation = False
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl("Begin Upgrade"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlManualDownloadDiv2() As HtmlGenericControl
        Dim div As New HtmlGenericControl("div")
        ManualDownloadDiv2 = div
        div.ID = "ManualDownloadDiv2"
        Dim infoImage As Image
        Dim cancelButton, maintenanceButton, beginButton As LinkButton
        Dim parser As IParserAccessor = div
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3437, 482, True))
        infoImage = __BuildControlImage6()
        parser.AddParsedSubObject(infoImage)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3919, 574, True))
        cancelButton = __BuildControlLinkButton3()
        parser.AddParsedSubObject(cancelButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        maintenanceButton = __BuildControlMaintenanceButton2()
        parser.AddParsedSubObject(maintenanceButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        beginButton = __BuildControlBeginUpgradeButton2()
        parser.AddParsedSubObject(beginButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        Return div
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlMainPanel() As Telerik.Web.UI.RadAjaxPanel
        Dim panel As New Telerik.Web.UI.RadAjaxPanel()
        MainPanel = panel
        panel.ApplyStyleSheetSkin(Me)
        panel.ID = "MainPanel"
        Dim titleImage As Image
        Dim buildNos, latestBuild, settings, beginUpgrade, manualDownload1, manualDownload2 As HtmlGenericControl
        Dim parser As IParserAccessor
        panel.Width = New Unit(100.0R, UnitType.Percentage)
        panel.Height = New Unit(100.0R, UnitType.Percentage)
        panel.CssClass = "mainPanel"
        parser = panel
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf & "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf & "         <div class=""title"">"))
        titleImage = __BuildControlImage2()
        parser.AddParsedSubObject(titleImage)
        parser.AddParsedSubObject(New LiteralControl("&nbsp;Passwordstate Upgrade</div> " & vbCrLf & "                    <div class=""line"" style=""width: 230px;""></div>" & vbCrLf & "                    "))
        buildNos = __BuildControlBuildNosDiv()
        parser.AddParsedSubObject(buildNos)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    " & vbCrLf & "                    "))
        latestBuild = __BuildControlLatestBuildDiv()
        parser.AddParsedSubObject(latestBuild)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                  " & vbCrLf & "                    "))
        settings = __BuildControlSettingsDiv()
        parser.AddParsedSubObject(settings)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "                    "))
        beginUpgrade = __BuildControlBeginUpgradeDiv()
        parser.AddParsedSubObject(beginUpgrade)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    " & vbCrLf & "                    "))
        manualDownload1 = __BuildControlManualDownloadDiv1()
        parser.AddParsedSubObject(manualDownload1)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "                    "))
        manualDownload2 = __BuildControlManualDownloadDiv2()
        parser.AddParsedSubObject(manualDownload2)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <br /><br /><br />" & vbCrLf & "       </div>" & vbCrLf & "            </div>" & vbCrLf & "    "))
        Return panel
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlform1() As HtmlForm
        Dim form As New HtmlForm()
        form1 = form
        form.ID = "form1"
        Dim scriptManager As Telerik.Web.UI.RadScriptManager
        Dim ajaxManager As Telerik.Web.UI.RadAjaxManager
        Dim panel As Telerik.Web.UI.RadAjaxPanel
        Dim parser As IParserAccessor = form
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        scriptManager = __BuildControlRadScriptManager1()
        parser.AddParsedSubObject(scriptManager)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        ajaxManager = __BuildControlRadAjaxManager1()
        parser.AddParsedSubObject(ajaxManager)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        "))
        panel = __BuildControlMainPanel()
        parser.AddParsedSubObject(panel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    "))
        Return form
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(__ctrl As upgrades_default_aspx)
        __ctrl.ViewStateEncryptionMode = ViewStateEncryptionMode.Always
        Me.InitializeCulture()
        Dim head As HtmlHead
        Dim form As HtmlForm
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        head = __BuildControlHead1()
        parser.AddParsedSubObject(head)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        form = __BuildControlform1()
        parser.AddParsedSubObject(form)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1005665108
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
