' Makes an ArcMap extension that registers itself under the ArcMap extension category when the
' assembly is COM-registered. Startup keeps the application, hooks document events and creates the
' shared TOCWindow held in g_pfrmTOCTab. On each new or opened document, the layout and focus-map
' event sources are re-hooked, and they are repointed when the focus map changes. Layers added to
' the map lose the first property-set extension that has a non-empty "SelriNexUniqueID". A
' versioned group of settings globals is written to and read from the document stream, for .mxd
' documents only.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI

<ComClass("CF9EFA1C-F51B-434D-BE43-1FFDAB030D6F", "6B47DDE1-9496-420E-B29C-9E9249A23F8A", "C7AA0CB7-E309-4E3B-A29D-F5AFC2B52AD1"), _
 ProgId("DormeNia.Extension")> _
Partial Public Class clsExtension
   Implements IExtension, IPersistVariant

    <ComVisible(False) _
     , ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComVisible(False) _
     , ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces are escapes, so the key ends in the class GUID wrapped in literal
        ' braces under HKEY_CLASSES_ROOT\CLSID.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxExtension.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxExtension.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "DormeNia"
        End Get
    End Property

    Public Sub Shutdown() Implements IExtension.Shutdown
        ' Setting the WithEvents fields to Nothing detaches their handlers, so no events reach
        ' this object after shutdown.
        g_pfrmTOCTab = Nothing
        m_docEvents = Nothing
        m_LayoutEvents = Nothing
        m_MapEvents = Nothing
        m_application = Nothing
        m_MXDoc = Nothing

    End Sub


    Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup

        Try
            m_application = initializationData
            ' With no application there is nothing to hook, so startup stops before any event or
            ' window is set up.
            If m_application Is Nothing Then Exit Sub

            m_MXDoc = m_application.Document

            ' m_MXDoc is set first because the handlers wired here read it.
            SetUpDocumentEvent(m_application.Document)

            g_pfrmTOCTab = New TOCWindow
            ' The window gets the same application object that the extension keeps.
            g_pfrmTOCTab.m_application = initializationData

            LicenseLevel(True)
        Catch err As Exception
            ' Any startup failure is shown to the user instead of being raised to the host.
            MsgBox(err.ToString)
        End Try

    End Sub

    Private Sub OnNewDocument() Handles m_docEvents.NewDocument
        ' The document reference is refreshed before re-hooking, since the layout and map handlers
        ' read m_MXDoc.
        m_MXDoc = m_application.Document

        SetUpLayoutEvent(m_MXDoc.PageLayout)

        SetUpMapEvent(m_MXDoc.FocusMap)


    End Sub
    Private Sub OnOpenDocument() Handles m_docEvents.OpenDocument
        m_MXDoc = m_application.Document

        SetUpLayoutEvent(m_MXDoc.PageLayout)

        SetUpMapEvent(m_MXDoc.FocusMap)

    End Sub

    Private Sub OnCloseDocument() Handles m_docEvents.CloseDocument
    End Sub

    Private Sub OnMapsChanged() Handles m_docEvents.MapsChanged
        ' Assigning a WithEvents field moves the ItemAdded handler to the new focus map; the
        ' reference check skips reassigning when the map is unchanged.
        If Not m_MapEvents Is m_MXDoc.FocusMap Then
            m_MapEvents = m_MXDoc.FocusMap
        End If

    End Sub
    Private Sub OnFocusMapChanged() Handles m_LayoutEvents.FocusMapChanged

        If Not m_MapEvents Is m_MXDoc.FocusMap Then
            m_MapEvents = m_MXDoc.FocusMap
        End If


    End Sub

    Private Sub OnItemAdded(ByVal Item As Object) Handles m_MapEvents.ItemAdded
        ' Remove extension properties if a map or layer is pasted into another map and the extension isn't loaded.
        Dim lIndex As Integer
        Dim pLayer As ILayer
        Dim pLyrExt As ILayerExtensions

        ' Only layers are examined; other added items are ignored.
        If TypeOf Item Is ILayer Then
            pLayer = Item
            ' From here on, a failed cast or property read goes on to the next statement; a
            ' missing property leaves strID empty, so nothing is removed.
            On Error Resume Next
            pLyrExt = pLayer
            If Not pLyrExt Is Nothing Then
                For lIndex = 0 To pLyrExt.ExtensionCount - 1
                    Dim pObj As Object = pLyrExt.Extension(lIndex)
                    If TypeOf pObj Is IPropertySet Then
                        Dim pPropSet As IPropertySet
                        pPropSet = pObj
                        On Error Resume Next
                        ' Extension property of this layer is not empty
                        Dim strID As String
                        strID = pPropSet.GetProperty("SelriNexUniqueID")
                        If Len(strID) > 0 Then
                            ' Removing shifts later indices, so the loop stops after the first
                            ' match and at most one extension is removed per added layer.
                            pLyrExt.RemoveExtension(lIndex)
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

    End Sub

#Region "IExtension Members"


    ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.esriSystem.IExtension.ID
        Get

        End Get
    End Property


    Private Sub IPersistVariant_Load(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Load
        Dim pDoc As IDocument = m_application.Document
        ' Save writes nothing for a template, so there is nothing to read and the settings stay.
        If pDoc.Type <> esriDocumentType.esriDocumentTypeDocument Then Exit Sub
        ' Reads must follow the order Save writes: version, active node key, list-pages flag,
        ' maximum, single-click flag, simplified-TOC flag.
        Dim nVersion As Integer = Stream.Read()
        ' A version above 3 stops after the version is read, so every setting keeps its current
        ' value.
        If nVersion > 3 Then Exit Sub

        g_pActiveNodeKey = Stream.Read()

        ' Version 1 streams hold only the node key, so the other settings get defaults.
        If nVersion = 1 Then
            g_bListPages = False
            g_lListPagesMaximum = 500
            g_bActivateOnSingleClick = False
            g_bUseSimplifiedTOC = False
        ElseIf nVersion = 2 Then 'Backwards compatibility for old Layouts MXDs
            g_bListPages = Stream.Read()
            g_lListPagesMaximum = Stream.Read()
            ' A stored maximum of 0 is read back as 500.
            If g_lListPagesMaximum = 0 Then g_lListPagesMaximum = 500
            g_bActivateOnSingleClick = False
            g_bUseSimplifiedTOC = False
        ElseIf nVersion >= 3 Then 'Backwards compatibility for old Layouts MXDs
            g_bListPages = Stream.Read()
            g_lListPagesMaximum = Stream.Read()
            If g_lListPagesMaximum = 0 Then g_lListPagesMaximum = 500
            g_bActivateOnSingleClick = Stream.Read()
            g_bUseSimplifiedTOC = Stream.Read()
        End If
    End Sub

    Private Sub IPersistVariant_Save(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Save
        Dim pDoc As IDocument

        pDoc = m_application.Document
        ' Data is written only for full documents, which matches Load's early exit for other
        ' types.
        If pDoc.Type = esriDocumentType.esriDocumentTypeDocument Then
            ' Save Version information
            Stream.Write(CShort(3))
            ' Save Last Active Sheet
            Stream.Write(g_pActiveNodeKey)

            Stream.Write(g_bListPages)
            Stream.Write(g_lListPagesMaximum)
            Stream.Write(g_bActivateOnSingleClick)
            Stream.Write(g_bUseSimplifiedTOC)

        Else
            ' For a template, nothing goes to the stream; when more than one template is counted,
            ' the user is warned.
            If g_pfrmTOCTab.GetTemplateCount > 1 Then
                MsgBox("Multiple layouts can't be saved in ArcMap template " & _
                        "(.mxt) documents!" & vbCrLf & vbCrLf & "Only the active " & _
                        "layout has been saved!  Save as '.mxd' to save " & _
                        "multiple layouts.", MsgBoxStyle.Critical, "Unable to " & _
                        "Save SelriNex Multiple Layouts to mxt!")
            End If
        End If
    End Sub
#End Region
End Class
