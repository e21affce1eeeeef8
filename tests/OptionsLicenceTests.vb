Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

''' <summary>Options dialog, licence level, automation class and COM registration.</summary>
Public Class OptionsLicenceTests

    ''' <summary>
    ''' Registry path under HKLM where Licence writes the registration values; cleanup deletes its
    ''' parent key tree, not only this key.
    ''' </summary>
    Private Const RegistrationKey As String = "Software\SelriNex\SelriNexLayoutManager"
    ''' <summary>
    ''' Title of the message the licence check shows when no licence is accepted; tests compare
    ''' lists of dialog titles against it.
    ''' </summary>
    Private Const Invalid As String = "Invalid License Information!"

    ''' <summary>A host with example/Atlas.mxd open and its layout pasted as a series layout of four pages.</summary>
    Private Function HostWithSeries() As ArcMapApplication
        Dim pApp As ArcMapApplication = StartHost()
        ' The path climbs four directories from the test output folder to reach the example
        ' folder, so changing the build output depth breaks every test that uses this helper.
        pApp.OpenDocument(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "example", "Atlas.mxd"))
        Dim pWindow As TOCWindow = Window(pApp)
        ' Copy must run before paste, because the paste builds SeriesLayout1 from the copied page
        ' layout, and SeriesPages reads its page nodes.
        pWindow.mnuCopyPageLayout_Click(Nothing, EventArgs.Empty)
        pWindow.mnuSeriesLayoutsPaste_Click(Nothing, EventArgs.Empty)
        Return pApp
    End Function

    ''' <summary>The texts of the series layout's nodes.</summary>
    Private Function SeriesPages(ByVal pWindow As TOCWindow) As String()
        ' Find searches the whole tree by node key, and (0) throws if SeriesLayout1 is missing, so
        ' callers must build it with HostWithSeries first; when page listing is off the array is
        ' empty.
        Return pWindow.tvwLayouts.Nodes.Find("SeriesLayout1", True)(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>Opens the options dialog from the window's toolbar and acts on it while it shows.</summary>
    Private Sub WithOptions(ByVal pWindow As TOCWindow, ByVal pAct As Action(Of Form))
        ' WhenDialogs starts its polling timer before the click, so the modal dialog, which blocks
        ' inside PerformClick, is still found; pAct must close it or the click never returns.
        WhenDialogs(pAct, Sub() Member(Of ToolStripButton)(pWindow, "tsbtnOptions").PerformClick())
    End Sub

    ''' <summary>
    ''' Checks the dialog's initial values, then that Apply refreshes the tree while the dialog
    ''' stays open, and that OK applies the rest and disposes the dialog.
    ''' </summary>
    <Fact>
    Public Sub OptionsDialogShowsTheSettingsAndApplyOrOKChangeTheTree()
        Dim pApp As ArcMapApplication = HostWithSeries()
        Dim pWindow As TOCWindow = Window(pApp)
        pApp.MainForm.Show()
        ' Shared global state; resetting it is what makes the double-click option show as checked
        ' in the snapshot below.
        g_bActivateOnSingleClick = False
        Assert.Equal({"North Sheet", "Centre Sheet", "South Sheet", "East Sheet"}, SeriesPages(pWindow))
        ' Results are captured inside the callback, because the dialog is disposed once it closes
        ' and the asserts run after WithOptions returns.
        Dim sShown As String = "", pAfterApply As String() = Nothing, bOpenAfterApply As Boolean
        Dim pDialog As Form = Nothing
        WithOptions(pWindow, Sub(pForm)
                                 pDialog = pForm
                                 ' One string holds four values: the maximum, page listing,
                                 ' double-click mode and Apply's enabled state, expected as "500
                                 ' True True False".
                                 sShown = Member(Of TextBox)(pForm, "txtMaxPages").Text & " " & Member(Of CheckBox)(pForm, "chkShowPages").Checked & " " & Member(Of RadioButton)(pForm, "optDoubleClick").Checked & " " & Member(Of Button)(pForm, "btnApply").Enabled
                                 Member(Of TextBox)(pForm, "txtMaxPages").Text = "2"
                                 ' With the maximum at 2, Apply cuts the four pages to the first
                                 ' two followed by a "..." node.
                                 Member(Of Button)(pForm, "btnApply").PerformClick()
                                 pAfterApply = SeriesPages(pWindow)
                                 bOpenAfterApply = pForm.Visible
                                 ' Turning listing off and pressing OK applies it, so after the
                                 ' form closes the series shows no page nodes while the maximum
                                 ' stays 2.
                                 Member(Of CheckBox)(pForm, "chkShowPages").Checked = False
                                 Member(Of Button)(pForm, "btnOK").PerformClick()
                             End Sub)
        Assert.Equal("500 True True False", sShown)
        Assert.Equal({"North Sheet", "Centre Sheet", "..."}, pAfterApply)
        Assert.True(bOpenAfterApply)
        Assert.True(pDialog.IsDisposed)
        ' The main form is enabled again once the modal dialog has closed.
        Assert.True(pApp.MainForm.Enabled)
        pApp.MainForm.Close()
        Assert.Empty(SeriesPages(pWindow))
        Assert.Equal(2, g_lListPagesMaximum)
    End Sub

    ''' <summary>
    ''' Cancel must discard every edit, and OK with only the click mode changed must keep the tree
    ''' unrebuilt.
    ''' </summary>
    <Fact>
    Public Sub OptionsCancelKeepsTheSettingsAndTheClickModeAloneDoesNotRefresh()
        Dim pWindow As TOCWindow = Window(HostWithSeries())
        ' The first root node is kept so that Assert.Same can later show the tree was not rebuilt,
        ' which would create new node objects.
        Dim pNode As TreeNode = pWindow.tvwLayouts.Nodes(0)
        g_bActivateOnSingleClick = False
        Try
            WithOptions(pWindow, Sub(pForm)
                                     Member(Of TextBox)(pForm, "txtMaxPages").Text = "2"
                                     Member(Of CheckBox)(pForm, "chkShowPages").Checked = False
                                     Member(Of RadioButton)(pForm, "optSingleClick").Checked = True
                                     Member(Of Button)(pForm, "btnCancel").PerformClick()
                                 End Sub)
            ' The expected values are unchanged after Cancel: maximum 500, listing on,
            ' double-click mode.
            Assert.Equal({500, True, False}, {g_lListPagesMaximum, g_bListPages, g_bActivateOnSingleClick})
            WithOptions(pWindow, Sub(pForm)
                                     Member(Of RadioButton)(pForm, "optSingleClick").Checked = True
                                     Member(Of Button)(pForm, "btnOK").PerformClick()
                                 End Sub)
            Assert.True(g_bActivateOnSingleClick)
            ' The same node object and all four pages remain, so a click-mode-only change triggers
            ' no refresh.
            Assert.Same(pNode, pWindow.tvwLayouts.Nodes(0))
            Assert.Equal(4, SeriesPages(pWindow).Length)
        Finally
            ' Runs even if an assert fails, so later tests start in double-click mode.
            g_bActivateOnSingleClick = False
        End Try
    End Sub

    <Fact>
    Public Sub OptionsIgnoreANonNumericNonPositiveOrTooLargeMaximum()
        Dim pWindow As TOCWindow = Window(HostWithSeries())
        Dim pNode As TreeNode = pWindow.tvwLayouts.Nodes(0)
        WithOptions(pWindow, Sub(pForm)
                                 ' Each text is rejected: non-numeric, zero, negative, and
                                 ' 3000000000, which exceeds the Int32 maximum of 2147483647;
                                 ' after all four Applies the maximum is still 500 and the tree is
                                 ' untouched.
                                 For Each sText As String In {"abc", "0", "-3", "3000000000"}
                                     Member(Of TextBox)(pForm, "txtMaxPages").Text = sText
                                     Member(Of Button)(pForm, "btnApply").PerformClick()
                                 Next
                                 Member(Of Button)(pForm, "btnOK").PerformClick()
                             End Sub)
        Assert.Equal(500, g_lListPagesMaximum)
        Assert.Same(pNode, pWindow.tvwLayouts.Nodes(0))
    End Sub

    <Fact>
    Public Sub LicenceMessageShowsAtStartAndTheMenusKeepOnlyActivate()
        ' A bare host is used instead of StartHost, so the start-up dialogs are captured: exactly
        ' one, the invalid-licence message.
        Dim pApp As New ArcMapApplication
        Assert.Equal({Invalid}, Answer(DialogResult.OK, Sub() pApp.Startup()))
        Dim pWindow As TOCWindow = Window(pApp)
        ' Without a licence only the activate items stay enabled; each assert passes sItem so a
        ' failure names the menu item.
        For Each sItem As String In {"mnuPageLayoutActivate", "mnuSeriesTemplateActivate", "mnuActivateTemplate"}
            Assert.True(Member(Of ToolStripMenuItem)(pWindow, sItem).Enabled, sItem)
        Next
        For Each sItem As String In {"mnuNewPageLayout", "mnuRenamePageLayout", "mnuSeriesTemplateMove", "mnuSeriesLayoutPageSetDefault", "mnuNewBookLayout", "mnuRemoveTemplate"}
            Assert.False(Member(Of ToolStripMenuItem)(pWindow, sItem).Enabled, sItem)
        Next
    End Sub

    ''' <summary>Runs the licence check with the message on, the registry key and License.ini as given; cleans both up.</summary>
    Private Function Licence(ByVal sSerial As String, Optional ByVal sFile As String = Nothing) As List(Of String)
        ' License.ini is looked for beside the add-in assembly; the test writes it there and
        ' always deletes it in Finally.
        Dim sIni As String = Path.Combine(Path.GetDirectoryName(GetType(TOCWindow).Assembly.Location), "License.ini")
        ' eLevel starts at a different level, so the final assert proves LicenseLevel really
        ' assigned Viewer.
        Dim eLevel As FENDEVEXLicense = FENDEVEXLicense.FENDEVEXPro, pTitles As List(Of String)
        Try
            ' Nothing means no registration key is created at all.
            If sSerial IsNot Nothing Then
                Using pKey As RegistryKey = Registry.LocalMachine.CreateSubKey(RegistrationKey)
                    pKey.SetValue("Organization Name", "Org")
                    pKey.SetValue("Serial Number", sSerial)
                    pKey.SetValue("Installation Date", "4/15/2006")
                End Using
            End If
            If sFile IsNot Nothing Then File.WriteAllText(sIni, sFile)
            ' True turns the message on; Answer clicks OK on each dialog and returns their titles.
            pTitles = Answer(DialogResult.OK, Sub() eLevel = LicenseLevel(True))
        Finally
            ' File.Delete does nothing when the file is absent, so it runs even when no file was
            ' written.
            File.Delete(sIni)
            If sSerial IsNot Nothing Then
                Registry.LocalMachine.DeleteSubKeyTree("Software\SelriNex")
                ' Software is removed only if it now has no subkeys, so a key that held other
                ' entries is kept.
                If Registry.LocalMachine.OpenSubKey("Software").SubKeyCount = 0 Then Registry.LocalMachine.DeleteSubKey("Software")
            End If
        End Try
        ' Every case in these tests ends at Viewer; the cases differ only in which messages
        ' appear.
        Assert.Equal(FENDEVEXLicense.FENDEVEXViewer, eLevel)
        Return pTitles
    End Function

    ''' <summary>
    ''' Four CRLF-ended key=value lines; the organisation value carries surrounding spaces, which
    ''' the VIEWER case still accepts quietly.
    ''' </summary>
    Private Function IniFile(ByVal sSerial As String, ByVal sDate As String) As String
        Return "APPLICATION=SelriNex Layout Manager" & vbCrLf & "ORGANIZATION_NAME= Org " & vbCrLf & "SERIAL_NUMBER=" & sSerial & vbCrLf & "INSTALLATION_DATE=" & sDate & vbCrLf
    End Function

    ''' <summary>
    ''' A missing key or a non-viewer serial shows the message; a VIEWER serial is quiet, and so is
    ''' a non-viewer registry serial when License.ini holds VIEWER.
    ''' </summary>
    <Fact>
    Public Sub LicenceFromTheRegistryIsViewerQuietlyOnlyForAViewerSerial()
        Assert.Equal({Invalid}, Licence(Nothing))
        Assert.Empty(Licence("VIEWER"))
        Assert.Equal({Invalid}, Licence("ABCD-1234-EFGH"))
        Assert.Empty(Licence("ABCD-1234-EFGH", IniFile("VIEWER", "4/15/2006")))
    End Sub

    ''' <summary>
    ''' In License.ini only VIEWER is quiet; a missing APPLICATION line or a lone serial line shows
    ''' the message, and an unparseable date shows a distinct error title.
    ''' </summary>
    <Fact>
    Public Sub LicenceFromLicenseIniRefusesEveryKeyAndAMalformedFile()
        Assert.Empty(Licence(Nothing, IniFile("VIEWER", "4/15/2006")))
        Assert.Equal({Invalid}, Licence(Nothing, IniFile("ABCD-1234-EFGH", "4/15/2006")))
        Assert.Equal({Invalid}, Licence(Nothing, "SERIAL_NUMBER=VIEWER" & vbCrLf))
        Assert.Equal({Invalid}, Licence(Nothing, IniFile("VIEWER", "4/15/2006").Replace("APPLICATION=", "APP=")))
        Assert.Equal({"License Manager Error!"}, Licence(Nothing, IniFile("ABCD-1234-EFGH", "not a date")))
    End Sub

    <Fact>
    Public Sub LicenceIsReusedForSixtySecondsOnSilentCallsOnly()
        ' Reflection reaches the private shared fields by their declared names, so renaming the
        ' module or the fields breaks this test.
        Dim pModule As Type = GetType(TOCWindow).Assembly.GetType("DormeNia.Common_Functions")
        Dim pChecked As FieldInfo = pModule.GetField("m_dLicenseChecked", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim pLevel As FieldInfo = pModule.GetField("m_lLicenseLevel", BindingFlags.NonPublic Or BindingFlags.Static)
        ' A kept level that no check gives (and that enables nothing) shows when it is reused.
        Dim eMark As FENDEVEXLicense = CType(-1, FENDEVEXLicense)
        pLevel.SetValue(Nothing, eMark)
        ' 59 seconds ago is inside the 60-second window, so the silent call returns the planted
        ' level unchanged.
        pChecked.SetValue(Nothing, Now.AddSeconds(-59))
        Assert.Equal(eMark, LicenseLevel())
        ' Licence passes True, and even inside the window the check reruns and shows the message,
        ' so reuse applies only to silent calls.
        Assert.Equal({Invalid}, Licence(Nothing))
        ' Both fields are planted again because the check run by Licence may have replaced them;
        ' at 61 seconds the silent call rechecks and returns Viewer.
        pLevel.SetValue(Nothing, eMark)
        pChecked.SetValue(Nothing, Now.AddSeconds(-61))
        Assert.Equal(FENDEVEXLicense.FENDEVEXViewer, LicenseLevel())
    End Sub

    <Fact>
    Public Sub AutomationClassReportsAndDrivesTheHostsWindow()
        Dim pWindow As TOCWindow = Window(HostWithSeries())
        ' pManager is typed Object, so the member calls below are late-bound and resolved at run
        ' time.
        Dim pManager As Object = CreateObject("DormeNia.DormeNiaManager")
        Assert.IsType(Of DormeNiaManager)(pManager)
        ' Active* describes the default page layout, whose name carries the " (Active)" suffix.
        Assert.Equal({"PageLayout1", "Default Layout (Active)", "PageLayout"}, {pManager.ActiveKey, pManager.ActiveName, pManager.ActiveType})
        ' TreeNodes hands out the window's own node objects, not copies.
        Assert.Same(pWindow.tvwLayouts.Nodes(1), pManager.TreeNodes(1))
        ' SetCurrent selects a layout by key without activating it: Current* report the series
        ' while Active* stay put until Activate.
        pManager.SetCurrent("SeriesLayout1")
        Assert.Equal({"SeriesLayout1", "Default Layout", "SeriesLayout"}, {pManager.CurrentKey, pManager.CurrentName, pManager.CurrentType})
        pManager.Activate()
        Assert.Equal({"SeriesLayout1", "SeriesLayout"}, {pManager.ActiveKey, pManager.ActiveType})
        pManager.DisplaySeriesPages(False)
        Assert.False(pManager.SeriesPagesDisplayed)
        Assert.Empty(SeriesPages(pWindow))
        ' A maximum set while listing is off takes effect when listing is turned back on, giving
        ' two pages and "...".
        pManager.SetMaxSeriesPagesDisplayed(2)
        pManager.DisplaySeriesPages(True)
        Assert.Equal(2, pManager.MaxSeriesPagesDisplayed)
        Assert.Equal({"North Sheet", "Centre Sheet", "..."}, SeriesPages(pWindow))
    End Sub

    <Fact>
    Public Sub RegistrationWritesAndRemovesTheComponentCategories()
        ' Maps each COM class to the category IDs its register function must write under
        ' Implemented Categories; the window class goes into four.
        Dim pCases As New Dictionary(Of Type, String()) From {
            {GetType(clsExtension), {ESRI.ArcGIS.ADF.CATIDs.MxExtension.ID}},
            {GetType(TOCWindowCommand), {ESRI.ArcGIS.ADF.CATIDs.MxCommands.ID}},
            {GetType(TOCWindow), {ESRI.ArcGIS.ADF.CATIDs.MxDockableWindows.ID, ESRI.ArcGIS.ADF.CATIDs.GxDockableWindows.ID, ESRI.ArcGIS.ADF.CATIDs.SxDockableWindows.ID, ESRI.ArcGIS.ADF.CATIDs.GMxDockableWindows.ID}}}
        For Each pCase As KeyValuePair(Of Type, String()) In pCases
            ' The CLSID subkey name is built from the ComClass attribute's ClassID, wrapped in
            ' braces.
            Dim sClass As String = "CLSID\{" & pCase.Key.GetCustomAttribute(Of ComClassAttribute)().ClassID & "}"
            Try
                Regasm(pCase.Key, GetType(ComRegisterFunctionAttribute))
                ' The names are compared as sorted, case-insensitive sets, since registry subkey
                ' order and case are not fixed.
                Assert.Equal(pCase.Value.Select(Function(s) "{" & s & "}").OrderBy(Function(s) s), Registry.ClassesRoot.OpenSubKey(sClass & "\Implemented Categories").GetSubKeyNames().OrderBy(Function(s) s), StringComparer.OrdinalIgnoreCase)
                Regasm(pCase.Key, GetType(ComUnregisterFunctionAttribute))
                ' Unregistering must leave the Implemented Categories key itself in place, but
                ' with no subkeys; opening it here would fail otherwise.
                Assert.Empty(Registry.ClassesRoot.OpenSubKey(sClass & "\Implemented Categories").GetSubKeyNames())
            Finally
                ' False makes the delete quiet when the key is already gone; CLSID itself is then
                ' removed only if it is empty.
                Registry.ClassesRoot.DeleteSubKeyTree(sClass, False)
                If Registry.ClassesRoot.OpenSubKey("CLSID").SubKeyCount = 0 Then Registry.ClassesRoot.DeleteSubKey("CLSID")
            End Try
        Next
    End Sub

    ''' <summary>Calls the class's shared sub that carries the attribute with the class's Type, as regasm does.</summary>
    Private Sub Regasm(ByVal pType As Type, ByVal pAttribute As Type)
        ' Single throws unless exactly one static method carries the attribute; it is invoked with
        ' the Type, as regasm passes it.
        pType.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static).Single(Function(m) m.IsDefined(pAttribute)).Invoke(Nothing, {pType})
    End Sub

End Class
