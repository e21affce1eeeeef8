Imports System.IO
Imports System.Xml.Linq
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

''' <summary>Start, command, new/save/open document, settings load, recovery and pasted layers.</summary>
Public Class StartTests

    Private Shared Function TempFile(ByVal sExtension As String) As String
        ' The "N" format gives 32 hex digits without hyphens, so names never collide; callers
        ' delete the file.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & sExtension)
    End Function

    ''' <summary>
    ''' A document holding one page layout "PageLayout1" named "Stored" and the add-in's settings stream
    ''' made of the given values (each Int16, String or Boolean as its type says).
    ''' </summary>
    Private Shared Function DocumentWithSettings(ByVal ParamArray pSettings As Object()) As String
        Dim sPath As String = TempFile(".mxd")
        ' Each value is tagged with its .NET type name (Int16, String, Boolean, Int32), which lets
        ' the reader rebuild it.
        Dim pValue = Function(v As Object) New XElement("Value", New XAttribute("type", v.GetType.Name), v)
        Dim pLayout As New XElement("PageLayout", New XElement("Text", New XAttribute("name", "Title"), New XAttribute("text", "Stored")))
        ' A fixed stream for the layouts extension describing one layout keyed PageLayout1 with
        ' the title text "Stored".
        Dim pLists As XElement() = {pValue(1), pValue(1), pValue("PageLayout1"), pValue("Stored"), pValue(""), pValue(1), New XElement("Value", New XAttribute("type", "PageLayout"), pLayout), pValue(0), pValue(0), pValue(0), pValue(0)}
        ' The settings values become the second extension's stream in the given order; the leading
        ' Int16 selects how the rest is read.
        Dim pDocument As New XElement("Document", New XAttribute("type", "Document"), New XElement("PageLayout"),
            New XElement("Extension", New XAttribute("progid", "FENDEVEXLayouts.Extension"), pLists),
            New XElement("Extension", New XAttribute("progid", "DormeNia.Extension"), pSettings.Select(pValue)))
        pDocument.Save(sPath)
        Return sPath
    End Function

    <Fact>
    Public Sub StartShowsTheLicenceMessageAndTheCommandShowsAndHidesTheRefreshedWindow()
        Dim pApp As New ArcMapApplication
        Assert.Contains("Invalid License Information!", TestHost.Answer(DialogResult.OK, Sub() pApp.Startup()))
        Dim pCommand As TOCWindowCommand = pApp.Commands.OfType(Of TOCWindowCommand).Single()
        Dim pFrame As DockableWindow = pApp.DockableWindows.Single()
        Assert.Equal("Layouts Table of Contents...", pCommand.Caption)
        Assert.False(pCommand.Checked)

        ' A layout is added before the window is first shown, so showing it must refresh the tree
        ' to list "Page Layout 2".
        Dim pPages As New FENDEVEXPageLayouts.FENDEVEXPageLayoutManager
        pPages.AddNew()
        ' OnClick toggles: the first call shows the frame and checks the command, and the second
        ' hides and unchecks it.
        pCommand.OnClick()
        Assert.True(pFrame.IsVisible())
        Assert.True(pCommand.Checked)
        Assert.Contains("Page Layout 2", TestHost.TreeText(TestHost.Window(pApp)))

        pCommand.OnClick()
        Assert.False(pFrame.IsVisible())
        Assert.False(pCommand.Checked)
        pApp.Shutdown()
    End Sub

    <Fact>
    Public Sub NewDocumentCreatesTheActiveDefaultLayout()
        Dim pApp As ArcMapApplication = TestHost.StartHost()
        Dim pWindow As TOCWindow = TestHost.Window(pApp)
        ' The layout added before NewDocument is discarded; only the default layout remains, keyed
        ' PageLayout1, active and bold.
        pWindow.mnuNewPageLayout_Click(Nothing, EventArgs.Empty)
        pApp.NewDocument()
        Assert.Equal("Page Layouts" & vbLf & "  Default Layout (Active)" & vbLf & "Map Series Layouts" & vbLf & "Book Layouts", TestHost.TreeText(pWindow))
        Assert.Equal("PageLayout1", General_Functions.g_pActiveNodeKey)
        Assert.True(pWindow.tvwLayouts.Nodes(0).Nodes(0).NodeFont.Bold)
    End Sub

    <Fact>
    Public Sub SavedDocumentBringsItsSettingsAndLayoutsBackOnOpen()
        Dim pApp As ArcMapApplication = TestHost.StartHost()
        Dim pWindow As TOCWindow = TestHost.Window(pApp)
        pWindow.mnuNewPageLayout_Click(Nothing, EventArgs.Empty)
        Dim pManager As New DormeNiaManager
        ' Three non-default settings are made before saving: maximum 20, listing off and
        ' single-click on.
        pManager.SetMaxSeriesPagesDisplayed(20)
        pManager.DisplaySeriesPages(False)
        General_Functions.g_bActivateOnSingleClick = True
        Dim sPath As String = TempFile(".mxd")
        pApp.SaveDocument(sPath)

        pApp.NewDocument()
        ' Reset after NewDocument so the assert after opening proves the value came from the saved
        ' file.
        General_Functions.g_bActivateOnSingleClick = False
        pApp.OpenDocument(sPath)
        Assert.Equal("Page Layouts" & vbLf & "  Default Layout (Active)" & vbLf & "  Page Layout 2" & vbLf & "Map Series Layouts" & vbLf & "Book Layouts", TestHost.TreeText(pWindow))
        Assert.False(pManager.SeriesPagesDisplayed)
        Assert.Equal(20, pManager.MaxSeriesPagesDisplayed)
        Assert.True(CBool(General_Functions.g_bActivateOnSingleClick))
        File.Delete(sPath)
    End Sub

    <Fact>
    Public Sub TemplateWarnsOnlyWithSeveralLayoutsAndKeepsNoSettings()
        Dim pApp As ArcMapApplication = TestHost.StartHost()
        Dim sPath As String = TempFile(".mxt")
        ' Saving a template with a single layout raises no dialog.
        Assert.Empty(TestHost.Answer(DialogResult.OK, Sub() pApp.SaveDocument(sPath)))

        TestHost.Window(pApp).mnuNewPageLayout_Click(Nothing, EventArgs.Empty)
        ' With two layouts the template save warns, and the file holds no Value elements, so
        ' reopening it gives only the default layout.
        Assert.Equal({"Unable to Save SelriNex Multiple Layouts to mxt!"}, TestHost.Answer(DialogResult.OK, Sub() pApp.SaveDocument(sPath)))
        Dim pRoot As XElement = XDocument.Load(sPath).Root
        Assert.Equal("Template", pRoot.@type)
        Assert.Empty(pRoot.Descendants("Value"))
        Assert.Empty(TestHost.Answer(DialogResult.OK, Sub() pApp.OpenDocument(sPath)))
        Assert.Equal("Page Layouts" & vbLf & "  Default Layout (Active)" & vbLf & "Map Series Layouts" & vbLf & "Book Layouts", TestHost.TreeText(TestHost.Window(pApp)))
        File.Delete(sPath)
    End Sub

    ''' <summary>
    ''' Versions 1 and 2 keep defaults apart from a nonzero maximum, version 3 also reads
    ''' single-click, and the same values under version 4 give listing on, 500 and double-click.
    ''' </summary>
    <Theory>
    <InlineData(New Object() {CShort(1), "PageLayout1"}, False, 500, False)>
    <InlineData(New Object() {CShort(2), "PageLayout1", False, 0}, False, 500, False)>
    <InlineData(New Object() {CShort(2), "PageLayout1", False, 30}, False, 30, False)>
    <InlineData(New Object() {CShort(3), "PageLayout1", False, 40, True, False}, False, 40, True)>
    <InlineData(New Object() {CShort(4), "PageLayout1", False, 40, True, False}, True, 500, False)>
    Public Sub SettingsLoadReadsEachVersion(ByVal pSettings As Object(), ByVal bListPages As Boolean, ByVal lMaximum As Integer, ByVal bSingleClick As Boolean)
        Dim pApp As ArcMapApplication = TestHost.StartHost()
        Dim sPath As String = DocumentWithSettings(pSettings)
        ' Reset first, so only the opened file can set single-click mode.
        General_Functions.g_bActivateOnSingleClick = False
        pApp.OpenDocument(sPath)
        Assert.Equal(bListPages, General_Functions.g_bListPages)
        Assert.Equal(lMaximum, General_Functions.g_lListPagesMaximum)
        Assert.Equal(bSingleClick, CBool(General_Functions.g_bActivateOnSingleClick))
        Assert.Equal("Page Layouts" & vbLf & "  Stored (Active)" & vbLf & "Map Series Layouts" & vbLf & "Book Layouts", TestHost.TreeText(TestHost.Window(pApp)))
        File.Delete(sPath)
    End Sub

    <Fact>
    Public Sub UnknownActiveLayoutIsRecoveredAsADatedCopy()
        Dim pApp As ArcMapApplication = TestHost.StartHost()
        ' PageLayout9 names no stored layout, so opening shows one critical message and adds a
        ' recovered layout, PageLayout2, with today's date, as the active second page layout.
        Dim sPath As String = DocumentWithSettings(CShort(1), "PageLayout9")
        Assert.Equal({"Selrinex Critical Issue"}, TestHost.Answer(DialogResult.OK, Sub() pApp.OpenDocument(sPath)))
        Assert.Equal("PageLayout2", General_Functions.g_pActiveNodeKey)
        Dim pRecovered As TreeNode = TestHost.Window(pApp).tvwLayouts.Nodes(0).Nodes(1)
        Assert.Equal("SELRINEX RECOVERED LAYOUT " & Today.Date.ToString & " (Active)", pRecovered.Text)
        File.Delete(sPath)
    End Sub

    <Fact>
    Public Sub LayerAddedToTheFocusMapLosesOnlyTheSelriNexExtension()
        Dim pApp As ArcMapApplication = TestHost.StartHost()
        pApp.NewDocument()
        ' The layer gets two property-set extensions; adding it to the focus map drops only the
        ' one holding the unique-ID property, and the other stays at index 0.
        Dim pLayer As New FeatureLayer
        Dim pPlain As New PropertySet
        pPlain.SetProperty("Other", "kept")
        Dim pSelriNex As New PropertySet
        pSelriNex.SetProperty("SelriNexUniqueID", "{1}")
        pLayer.AddExtension(pPlain)
        pLayer.AddExtension(pSelriNex)
        pApp.MxDocument.FocusMap.AddLayer(pLayer)
        Assert.Equal(1, pLayer.ExtensionCount)
        Assert.Same(pPlain, pLayer.Extension(0))
    End Sub

End Class
