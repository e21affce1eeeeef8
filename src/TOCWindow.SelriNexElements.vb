' Lists the page-layout elements that carry SelriNex properties in a grid, and lets the user edit
' those properties or remove them. RefreshSelriNexElementList walks the layout's graphics
' container in five passes and asks each manager field whether an element holds its role. Each
' matching element is added to m_pSelriNexElements, and a grid row naming its roles is added in
' the same order. Because of that order, grid row index + 1 is always the key into the 1-based
' Collection, and the edit and delete handlers both rely on it. Delete strips the roles and then
' rebuilds both lists.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Partial Public Class TOCWindow
  Inherits System.Windows.Forms.UserControl
  Implements IDockableWindowDef

  ''' <summary>
  ''' Rebuilds m_pSelriNexElements and the grid from scratch. Pass one lists frames, text elements,
  ''' children of enumerable elements and group elements, and plain anchors. Passes two to five each
  ''' list one group role, in this order: series index, page index, dynamic legend, detail frame. An
  ''' element that matches several of those group roles gets one row, and one Collection entry, for
  ''' each pass it matches.
  ''' </summary>
  Public Sub RefreshSelriNexElementList()
    Dim doc As IMxDocument
    Dim pPageLayout As IPageLayout

    doc = m_application.Document
    pPageLayout = doc.PageLayout
    ' With no page layout, the old Collection and grid rows are left untouched.
    If (pPageLayout Is Nothing) Then Exit Sub

    ' The Collection and the grid are reset together so that their positions start aligned. Every
    ' later Add to one is paired with a Rows.Add to the other.
    m_pSelriNexElements = New Collection

    DataGridElementList.Rows.Clear()

    Dim graphicsContainer As IGraphicsContainer
    ' The page layout is used through its IGraphicsContainer interface to walk its top-level
    ' elements.
    graphicsContainer = pPageLayout
    ' Reset puts the cursor before the first element. Next then returns Nothing once the container
    ' is exhausted, which ends each While loop.
    graphicsContainer.Reset()
    Dim pElement As IElement
    Dim pElementProperties As IElementProperties
    Dim elementName As String
    Dim childName As String
    Dim mapFrame As IMapFrame
    Dim groupElement As IGroupElement
    Dim childElement As IElement
    Dim enumElement As IEnumElement
    Dim isML As Boolean
    Dim txtElement As ITextElement
    Dim isMLchildren As Boolean
    Dim MLelement As IElement
    Dim i As Object

    pElement = graphicsContainer.Next
    elementName = ""
    childName = ""
    isML = False
    Dim elementMLtype As String
    elementMLtype = ""
    Dim childMLtype As String
    childMLtype = ""
    isMLchildren = False
    ' First pass. Each top-level element is tested against exactly one interface branch, because
    ' the ElseIf chain stops at the first TypeOf that matches.
    While Not pElement Is Nothing
      ' The flag and label are cleared per element, so roles found for one element never carry
      ' over to the next.
      isML = False
      elementName = ""
      elementMLtype = ""
      If TypeOf pElement Is IMapFrame Then
        mapFrame = pElement
        ' Map series, series locator and series key are exclusive here: only the first that
        ' matches is labelled. Thematic series is tested separately below, so a frame that is both
        ' a map series and a thematic series frame gets the label "Map Series Frame, Thematic
        ' Series Frame".
        If m_pMapSeriesManager.IsMapSeriesFrame(mapFrame) Then
          isML = True
          ' This Len test appears before every label. It starts the label when it is empty and
          ' otherwise appends ", " and the new role, building a comma-separated list.
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Map Series Frame"
          Else
            elementMLtype = elementMLtype & ", " & "Map Series Frame"
          End If
          ' Anchor is only tested after a frame role has matched. A frame that is an anchor and
          ' nothing else is picked up by the check after this chain.
          If m_pAnchorManager.IsAnchorElement(pElement) Then
            If Len(elementMLtype) <= 0 Then
              elementMLtype = "Anchor"
            Else
              elementMLtype = elementMLtype & ", " & "Anchor"
            End If
          End If
        ElseIf m_pSeriesLocatorManager.IsSeriesLocatorFrame(mapFrame) Then
          isML = True
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Series Locator Frame"
          Else
            elementMLtype = elementMLtype & ", " & "Series Locator Frame"
          End If
          If m_pAnchorManager.IsAnchorElement(pElement) Then
            If Len(elementMLtype) <= 0 Then
              elementMLtype = "Anchor"
            Else
              elementMLtype = elementMLtype & ", " & "Anchor"
            End If
          End If
        ElseIf m_pSeriesKeyManager.IsSeriesKeyFrame(mapFrame) Then
          isML = True
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Series Key Frame"
          Else
            elementMLtype = elementMLtype & ", " & "Series Key Frame"
          End If
          If m_pAnchorManager.IsAnchorElement(pElement) Then
            If Len(elementMLtype) <= 0 Then
              elementMLtype = "Anchor"
            Else
              elementMLtype = elementMLtype & ", " & "Anchor"
            End If
          End If
        End If
        ' Independent of the If/ElseIf above, so this role can add to a label already started for
        ' the same frame.
        If m_pThematicSeriesManager.IsThematicSeriesFrame(mapFrame) Then
          isML = True
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Thematic Series Frame"
          Else
            elementMLtype = elementMLtype & ", " & "Thematic Series Frame"
          End If
          If m_pAnchorManager.IsAnchorElement(pElement) Then
            If Len(elementMLtype) <= 0 Then
              elementMLtype = "Anchor"
            Else
              elementMLtype = elementMLtype & ", " & "Anchor"
            End If
          End If
        End If
      ElseIf TypeOf pElement Is ITextElement Then
        txtElement = pElement
        ' Series text and geo-text are tested independently. A text element holding both roles is
        ' labelled "Series Text, Geo-Text".
        If m_pSeriesTextManager.IsSeriesTextElement(txtElement) Then
          isML = True
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Series Text"
          Else
            elementMLtype = elementMLtype & ", " & "Series Text"
          End If
          If m_pAnchorManager.IsAnchorElement(pElement) Then
            If Len(elementMLtype) <= 0 Then
              elementMLtype = "Anchor"
            Else
              elementMLtype = elementMLtype & ", " & "Anchor"
            End If
          End If
        End If
        If m_pGeoTextManager.IsGeoTextElement(txtElement) Then
          isML = True
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Geo-Text"
          Else
            elementMLtype = elementMLtype & ", " & "Geo-Text"
          End If
          If m_pAnchorManager.IsAnchorElement(pElement) Then
            If Len(elementMLtype) <= 0 Then
              elementMLtype = "Anchor"
            Else
              elementMLtype = elementMLtype & ", " & "Anchor"
            End If
          End If
        End If
      ElseIf TypeOf pElement Is IEnumElement Then
        ' For an enumerable element, the matching children get their own rows, and the parent is
        ' not listed by this branch. The parent is only listed if the anchor check below marks it.
        enumElement = pElement
        ' The child enumerator is reset before its first Next so iteration starts at the first
        ' child.
        enumElement.Reset()
        childElement = enumElement.Next
        Do Until childElement Is Nothing
          isMLchildren = False
          childMLtype = ""
          ' Clearing elementName here is harmless for the parent, because elementName is
          ' reassigned before the parent's row is written.
          elementName = ""

          If TypeOf childElement Is IMapFrame Then
            mapFrame = childElement
            If m_pMapSeriesManager.IsMapSeriesFrame(mapFrame) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Map Series Frame"
              Else
                childMLtype = childMLtype & ", " & "Map Series Frame"
              End If
            ElseIf m_pSeriesLocatorManager.IsSeriesLocatorFrame(mapFrame) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Series Locator Frame"
              Else
                childMLtype = childMLtype & ", " & "Series Locator Frame"
              End If
            ElseIf m_pSeriesKeyManager.IsSeriesKeyFrame(mapFrame) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Series Key Frame"
              Else
                childMLtype = childMLtype & ", " & "Series Key Frame"
              End If
            End If
            If m_pThematicSeriesManager.IsThematicSeriesFrame(mapFrame) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Thematic Series Frame"
              Else
                childMLtype = childMLtype & ", " & "Thematic Series Frame"
              End If
            End If
          ElseIf TypeOf childElement Is ITextElement Then
            txtElement = childElement
            If m_pSeriesTextManager.IsSeriesTextElement(txtElement) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Series Text"
              Else
                childMLtype = childMLtype & ", " & "Series Text"
              End If
            End If
            If m_pGeoTextManager.IsGeoTextElement(txtElement) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Geo-Text"
              Else
                childMLtype = childMLtype & ", " & "Geo-Text"
              End If
            End If
          End If
          ' A child that is only an anchor is still listed, but with whatever childMLtype holds,
          ' since this line adds no label text.
          If m_pAnchorManager.IsAnchorElement(childElement) Then isMLchildren = True
          If isMLchildren Then
            ' The child itself, not its parent, goes into the Collection, so editing or deleting
            ' that row acts on the child.
            m_pSelriNexElements.Add(childElement)
            pElementProperties = childElement
            elementName = pElementProperties.Name
            If Len(elementName) <= 0 Then elementName = "Unnamed Element"
            DataGridElementList.Rows.Add(New String() {elementName, childMLtype})
          End If
          childElement = enumElement.Next
        Loop

      ElseIf TypeOf pElement Is IGroupElement Then
        ' Group members are read by a 0-based position, from 0 to ElementCount - 1. An empty group
        ' runs no iterations.
        groupElement = pElement
        For i = 0 To groupElement.ElementCount - 1
          isMLchildren = False
          childName = ""
          childMLtype = ""
          ' i is declared As Object, so CInt converts it for the Element call.
          MLelement = groupElement.Element(CInt(i))
          If TypeOf MLelement Is IMapFrame Then
            mapFrame = MLelement
            If m_pMapSeriesManager.IsMapSeriesFrame(mapFrame) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Map Series Frame"
              Else
                childMLtype = childMLtype & ", " & "Map Series Frame"
              End If
            ElseIf m_pSeriesLocatorManager.IsSeriesLocatorFrame(mapFrame) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Series Locator Frame"
              Else
                childMLtype = childMLtype & ", " & "Series Locator Frame"
              End If
            ElseIf m_pSeriesKeyManager.IsSeriesKeyFrame(mapFrame) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Series Key Frame"
              Else
                childMLtype = childMLtype & ", " & "Series Key Frame"
              End If
            End If
            If m_pThematicSeriesManager.IsThematicSeriesFrame(mapFrame) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Thematic Series Frame"
              Else
                childMLtype = childMLtype & ", " & "Thematic Series Frame"
              End If
            End If
          ElseIf TypeOf MLelement Is ITextElement Then
            txtElement = MLelement
            If m_pSeriesTextManager.IsSeriesTextElement(txtElement) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Series Text"
              Else
                childMLtype = childMLtype & ", " & "Series Text"
              End If
            End If
            If m_pGeoTextManager.IsGeoTextElement(txtElement) Then
              isMLchildren = True
              If Len(childMLtype) <= 0 Then
                childMLtype = "Geo-Text"
              Else
                childMLtype = childMLtype & ", " & "Geo-Text"
              End If
            End If
          End If
          ' Group members are listed only for frame or text roles. This loop does not test members
          ' for anchor.
          If isMLchildren Then
            m_pSelriNexElements.Add(MLelement)
            pElementProperties = MLelement
            childName = pElementProperties.Name
            If Len(childName) <= 0 Then childName = "Unnamed Element"
            DataGridElementList.Rows.Add(New String() {childName, childMLtype})
          End If
        Next
      End If

      ' This catches anchors that matched no role above. Anchor groups that are series index, page
      ' index, dynamic legend or detail frame are skipped here because the later passes list them
      ' with "Anchor" appended, and listing them here too would give a duplicate row.
      If m_pAnchorManager.IsAnchorElement(pElement) And Not isML Then
        If TypeOf pElement Is IGroupElement Then
          Dim pGroupElem As IGroupElement
          pGroupElem = pElement
          ' VB's And evaluates all four manager calls even when an earlier one is already False.
          If (Not m_pSeriesIndexManager.IsSeriesIndexElement(pGroupElem)) And (Not m_pPageIndexManager.IsPageIndexElement(pGroupElem)) And (Not m_pDynamicLegendManager.IsDynamicLegendElement(pGroupElem)) And (Not m_pDetailFrameManager.IsDetailFrameElement(pGroupElem)) Then
            isML = True
            If Len(elementMLtype) <= 0 Then
              elementMLtype = "Anchor"
            Else
              elementMLtype = elementMLtype & ", " & "Anchor"
            End If
          End If
        Else
          isML = True
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Anchor"
          Else
            elementMLtype = elementMLtype & ", " & "Anchor"
          End If
        End If
      End If

      ' Written after the anchor check, so the label can hold roles plus "Anchor", or "Anchor"
      ' alone.
      If isML Then
        m_pSelriNexElements.Add(pElement)
        pElementProperties = pElement
        elementName = pElementProperties.Name
        If Len(elementName) <= 0 Then elementName = "Unnamed Element"
        DataGridElementList.Rows.Add(New String() {elementName, elementMLtype})
      End If

      ' Advance at the end of the loop body. Moving this line would skip or repeat elements.
      pElement = graphicsContainer.Next
    End While


    ' Second pass. The cursor is rewound because the first pass left it at the end.
    graphicsContainer.Reset()
    pElement = graphicsContainer.Next
    While Not pElement Is Nothing
      isML = False
      elementName = ""
      elementMLtype = ""
      If TypeOf pElement Is IGroupElement Then
        Dim pGroupElem As IGroupElement
        pGroupElem = pElement
        ' Only group elements are tested, so listed entries here are always top-level groups with
        ' the series index role.
        If m_pSeriesIndexManager.IsSeriesIndexElement(pGroupElem) Then
          isML = True
          elementMLtype = "Series Index"
        End If
        ' The anchor test only affects the label. A group that is an anchor but not a series index
        ' gets no row in this pass; the first pass already listed it.
        If m_pAnchorManager.IsAnchorElement(pElement) Then
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Anchor"
          Else
            elementMLtype = elementMLtype & ", " & "Anchor"
          End If
        End If
        ' The local reference is dropped once this element is done. The Dim inside the If block is
        ' re-declared on every loop iteration.
        pGroupElem = Nothing
      End If
      If isML Then
        m_pSelriNexElements.Add(pElement)
        pElementProperties = pElement
        elementName = pElementProperties.Name
        If Len(elementName) <= 0 Then elementName = "Unnamed Element"
        DataGridElementList.Rows.Add(New String() {elementName, elementMLtype})
      End If
      pElement = graphicsContainer.Next
    End While

    ' Third pass, for page index groups. It has the same structure as the series index pass, so
    ' these rows follow all series index rows.
    graphicsContainer.Reset()
    pElement = graphicsContainer.Next
    While Not pElement Is Nothing
      isML = False
      elementName = ""
      elementMLtype = ""
      If TypeOf pElement Is IGroupElement Then
        Dim pGroupElem As IGroupElement
        pGroupElem = pElement
        If m_pPageIndexManager.IsPageIndexElement(pGroupElem) Then
          isML = True
          elementMLtype = "Page Index"
        End If
        If m_pAnchorManager.IsAnchorElement(pElement) Then
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Anchor"
          Else
            elementMLtype = elementMLtype & ", " & "Anchor"
          End If
        End If
        pGroupElem = Nothing
      End If
      If isML Then
        m_pSelriNexElements.Add(pElement)
        pElementProperties = pElement
        elementName = pElementProperties.Name
        If Len(elementName) <= 0 Then elementName = "Unnamed Element"
        DataGridElementList.Rows.Add(New String() {elementName, elementMLtype})
      End If
      pElement = graphicsContainer.Next
    End While

    ' Fourth pass, for dynamic legend groups, with rows appended after the page index rows.
    graphicsContainer.Reset()
    pElement = graphicsContainer.Next
    While Not pElement Is Nothing
      isML = False
      elementName = ""
      elementMLtype = ""
      If TypeOf pElement Is IGroupElement Then
        Dim pGroupElem As IGroupElement
        pGroupElem = pElement
        If m_pDynamicLegendManager.IsDynamicLegendElement(pGroupElem) Then
          isML = True
          elementMLtype = "Dynamic Legend"
        End If
        If m_pAnchorManager.IsAnchorElement(pElement) Then
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Anchor"
          Else
            elementMLtype = elementMLtype & ", " & "Anchor"
          End If
        End If
        pGroupElem = Nothing
      End If
      If isML Then
        m_pSelriNexElements.Add(pElement)
        pElementProperties = pElement
        elementName = pElementProperties.Name
        If Len(elementName) <= 0 Then elementName = "Unnamed Element"
        DataGridElementList.Rows.Add(New String() {elementName, elementMLtype})
      End If
      pElement = graphicsContainer.Next
    End While

    ' Fifth pass, for detail frame groups. These are the last rows, so their Collection keys are
    ' the highest.
    graphicsContainer.Reset()
    pElement = graphicsContainer.Next
    While Not pElement Is Nothing
      isML = False
      elementName = ""
      elementMLtype = ""
      If TypeOf pElement Is IGroupElement Then
        Dim pGroupElem As IGroupElement
        pGroupElem = pElement
        If m_pDetailFrameManager.IsDetailFrameElement(pGroupElem) Then
          isML = True
          elementMLtype = "Detail Frame"
        End If
        If m_pAnchorManager.IsAnchorElement(pElement) Then
          If Len(elementMLtype) <= 0 Then
            elementMLtype = "Anchor"
          Else
            elementMLtype = elementMLtype & ", " & "Anchor"
          End If
        End If
        pGroupElem = Nothing
      End If
      If isML Then
        m_pSelriNexElements.Add(pElement)
        pElementProperties = pElement
        elementName = pElementProperties.Name
        If Len(elementName) <= 0 Then elementName = "Unnamed Element"
        DataGridElementList.Rows.Add(New String() {elementName, elementMLtype})
      End If
      pElement = graphicsContainer.Next
    End While

    ' Buttons follow the row count after a rebuild. The SelectionChanged handler narrows them
    ' again as the selection changes.
    If DataGridElementList.Rows.Count = 0 Then
      ButtonEditProperties.Enabled = False
      ButtonDeletePropertiess.Enabled = False
      ButtonFlash.Enabled = False
    Else
      ButtonEditProperties.Enabled = True
      ButtonDeletePropertiess.Enabled = True
      ButtonFlash.Enabled = True
    End If

  End Sub

  ''' <summary>
  ''' A double-click runs the flash handler only while its button is enabled, which SelectionChanged
  ''' limits to a single selected row.
  ''' </summary>
  Private Sub DataGridElementList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    If ButtonFlash.Enabled Then ButtonFlash_Click(ButtonFlash, New System.EventArgs())
  End Sub

  ''' <summary>
  ''' Zero rows selected disables everything. One row enables all three buttons. Several rows keep
  ''' only delete enabled, since edit and flash act on a single element.
  ''' </summary>
  Private Sub DataGridElementList_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    If DataGridElementList.SelectedRows.Count = 0 Then
      ButtonEditProperties.Enabled = False
      ButtonDeletePropertiess.Enabled = False
      ButtonFlash.Enabled = False
    ElseIf DataGridElementList.SelectedRows.Count = 1 Then
      ButtonEditProperties.Enabled = True
      ButtonDeletePropertiess.Enabled = True
      ButtonFlash.Enabled = True
    ElseIf DataGridElementList.SelectedRows.Count > 1 Then
      ButtonEditProperties.Enabled = False
      ButtonDeletePropertiess.Enabled = True
      ButtonFlash.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Opens a modal property sheet for one listed element, with one page for each SelriNex role that
  ''' the element holds.
  ''' </summary>
  Private Sub ButtonEditProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' Exactly one row is required, so the loop below leaves i at that row's key.
    If Not DataGridElementList.SelectedRows.Count = 1 Then
      MsgBox("Please select a single element to edit properties!", vbOKOnly + vbExclamation, "Select One Element!")
      Exit Sub
    End If

    Dim i As Object
    For Each dataGridSelectedRow As DataGridViewRow In DataGridElementList.SelectedRows
      ' Grid rows are 0-based and Collection items are 1-based. For example, the third row (Index
      ' 2) maps to Collection item 3.
      i = dataGridSelectedRow.Index + 1
    Next

    Dim pElement As IElement
    ' This is correct only while grid order still matches the Collection order built by the last
    ' refresh.
    pElement = m_pSelriNexElements.Item(i)

    Dim pElementProperties As IElementProperties
    pElementProperties = pElement
    Dim elementName As String
    elementName = pElementProperties.Name

    Dim pPropertySheet As IComPropertySheet
    pPropertySheet = New ComPropertySheet
    Dim selectionSet As ISet
    selectionSet = New ESRI.ArcGIS.esriSystem.Set
    ' An empty name falls back to a plain title. A named element gets its name in parentheses.
    If Len(elementName) <= 0 Then
      pPropertySheet.Title = "SelriNex Properties"
    Else
      pPropertySheet.Title = "SelriNex Properties (" & elementName & ")"
    End If
    pPropertySheet.HideHelpButton = True

    ' Existing category IDs are cleared so that only the pages added explicitly below are shown.
    pPropertySheet.ClearCategoryIDs()

    pPropertySheet.AddCategoryID(New UID)

    Dim mframeElement As IMapFrame
    Dim txtElement As ITextElement
    Dim gElement As IGroupElement
    Dim proceed As Boolean
    Dim editSucceeded As Boolean
    proceed = False

    ' Frame roles are not exclusive here, unlike in the list. A frame holding several roles gets a
    ' page for each one.
    If TypeOf pElement Is IMapFrame Then
      mframeElement = pElement
      If m_pMapSeriesManager.IsMapSeriesFrame(mframeElement) Then
        pPropertySheet.AddPage(New FENDEVEXMapSeries.MapSeriesPropertyPage)
        proceed = True
      End If
      If m_pSeriesLocatorManager.IsSeriesLocatorFrame(mframeElement) Then
        pPropertySheet.AddPage(New FENDEVEXLocator.SeriesLocatorPropertyPage)
        proceed = True
      End If
      If m_pSeriesKeyManager.IsSeriesKeyFrame(mframeElement) Then
        pPropertySheet.AddPage(New FENDEVEXKey.SeriesKeyPropertyPage)
        proceed = True
      End If
      If m_pThematicSeriesManager.IsThematicSeriesFrame(mframeElement) Then
        pPropertySheet.AddPage(New FENDEVEXThemes.ThematicSeriesPropertyPage)
        proceed = True
      End If
      ' The frame is added to the selection only if at least one frame page was added.
      If proceed Then selectionSet.Add(mframeElement)
    End If

    ' Text roles are checked independently of frame roles. Each matching text role adds its page
    ' and adds the element to the selection.
    If TypeOf pElement Is ITextElement Then
      txtElement = pElement
      If m_pSeriesTextManager.IsSeriesTextElement(txtElement) Then
        'Create a new instance of the SeriesTextPropertyPage
        pPropertySheet.AddPage(New FENDEVEXSeriesText.SeriesTextPropertyPage)
        selectionSet.Add(txtElement)
      End If
      If m_pGeoTextManager.IsGeoTextElement(txtElement) Then
        pPropertySheet.AddPage(New FENDEVEXGeoText.GeoTextPropertyPage)
        selectionSet.Add(txtElement)
      End If
    End If

    ' Each of the four group roles is checked in its own block, so a group holding several roles
    ' gets a page for each.
    If TypeOf pElement Is IGroupElement Then
      gElement = pElement
      If m_pSeriesIndexManager.IsSeriesIndexElement(gElement) Then
        pPropertySheet.AddPage(New FENDEVEXSeriesIndex.SeriesIndexPropertyPage)
        selectionSet.Add(gElement)
      End If
    End If
    If TypeOf pElement Is IGroupElement Then
      gElement = pElement
      If m_pPageIndexManager.IsPageIndexElement(gElement) Then
        pPropertySheet.AddPage(New FENDEVEXPageIndex.PageIndexPropertyPage)
        selectionSet.Add(gElement)
      End If
    End If

    If TypeOf pElement Is IGroupElement Then
      gElement = pElement
      If m_pDynamicLegendManager.IsDynamicLegendElement(gElement) Then
        pPropertySheet.AddPage(New FENDEVEXDynamicLegend.DynamicLegendPropertyPage)
        selectionSet.Add(gElement)
      End If
    End If

    If TypeOf pElement Is IGroupElement Then
      gElement = pElement
      If m_pDetailFrameManager.IsDetailFrameElement(gElement) Then
        pPropertySheet.AddPage(New FENDEVEXDetailFrame.DetailFramePropertyPage)
        selectionSet.Add(gElement)
      End If
    End If

    ' Anchor is checked last for every element type, so the anchor page always comes after any
    ' role pages.
    If m_pAnchorManager.IsAnchorElement(pElement) Then
      pPropertySheet.AddPage(New FENDEVEXAnchor.AnchorPropertyPage)
      selectionSet.Add(pElement)
    End If

    ' The sheet opens only if its pages accept the selection. The application window handle is its
    ' parent, which makes the dialog modal to it.
    If pPropertySheet.CanEdit(selectionSet) Then
      editSucceeded = pPropertySheet.EditProperties(selectionSet, m_application.hWnd)
    End If
  End Sub

  ''' <summary>
  ''' Lets the user rebuild the list by hand, for example after the layout changed outside this
  ''' window.
  ''' </summary>
  Private Sub ButtonRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    RefreshSelriNexElementList()
  End Sub

  ''' <summary>
  ''' Removes every SelriNex role from each selected element, after a confirmation, and then
  ''' rebuilds the list.
  ''' </summary>
  Private Sub ButtonDeletePropertiess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If DataGridElementList.SelectedRows.Count <= 0 Then
      MsgBox("Please select one or more elements to remove SelriNex properties from!", vbOKOnly + vbExclamation, "Nothing Selected!")
      Exit Sub
    End If

    Dim userChoice As Object
    ' Only an explicit No aborts. The vbYesNo dialog offers no other choice.
    userChoice = MsgBox("This operation can not be undone!" & vbCrLf & vbCrLf & "Remove SelriNex properties from selected elements?", vbYesNo, "Can't Undo")
    If userChoice = MsgBoxResult.No Then Exit Sub

    Dim pElement As IElement
    Dim mframeElement As IMapFrame
    Dim txtElement As ITextElement
    Dim gElement As IGroupElement
    Dim index As Object
    ' Several rows can be selected. The Collection is not changed during this loop, so each row's
    ' index + 1 still names the same element until the refresh below.
    For Each dataGridSelectedRow As DataGridViewRow In DataGridElementList.SelectedRows
      index = dataGridSelectedRow.Index + 1

      ' Same 0-to-1-based mapping as in the edit handler: row Index 0 reads Collection item 1.
      pElement = m_pSelriNexElements.Item(index)
      ' Every role test runs without ElseIf, so an element holding several roles has all of them
      ' removed in one pass.
      If TypeOf pElement Is IMapFrame Then
        mframeElement = pElement
        If m_pMapSeriesManager.IsMapSeriesFrame(mframeElement) Then m_pMapSeriesManager.RemoveSeriesProperties(mframeElement)
        If m_pSeriesLocatorManager.IsSeriesLocatorFrame(mframeElement) Then m_pSeriesLocatorManager.RemoveLocatorProperties(mframeElement)
        If m_pSeriesKeyManager.IsSeriesKeyFrame(mframeElement) Then m_pSeriesKeyManager.RemoveKeyProperties(mframeElement)
        If m_pThematicSeriesManager.IsThematicSeriesFrame(mframeElement) Then m_pThematicSeriesManager.RemoveSeriesProperties(mframeElement)
      End If

      If TypeOf pElement Is ITextElement Then
        txtElement = pElement
        If m_pSeriesTextManager.IsSeriesTextElement(txtElement) Then m_pSeriesTextManager.RemoveSeriesTextProperties(txtElement)
        If m_pGeoTextManager.IsGeoTextElement(txtElement) Then m_pGeoTextManager.RemoveGeoTextProperties(txtElement)
      End If

      If TypeOf pElement Is IGroupElement Then
        gElement = pElement
        If m_pPageIndexManager.IsPageIndexElement(gElement) Then m_pPageIndexManager.RemovePageIndexProperties(gElement)
        If m_pSeriesIndexManager.IsSeriesIndexElement(gElement) Then m_pSeriesIndexManager.RemoveSeriesIndexProperties(gElement)
        If m_pDynamicLegendManager.IsDynamicLegendElement(gElement) Then m_pDynamicLegendManager.RemoveDynamicLegendProperties(gElement)
        If m_pDetailFrameManager.IsDetailFrameElement(gElement) Then m_pDetailFrameManager.RemoveDetailFrameProperties(gElement)
      End If
      ' Anchor removal runs for any element type, after its other roles are gone.
      If m_pAnchorManager.IsAnchorElement(pElement) Then m_pAnchorManager.RemoveAnchorProperties(pElement)

    Next
    ' Rebuilding afterwards drops the cleared elements and realigns grid rows with the Collection.
    RefreshSelriNexElementList()
  End Sub


End Class
