' Flashes the element picked in the grid on the map, and backs up the current page layout when the
' active layout cannot be determined. The flash handler takes the single selected grid row, finds
' the matching entry in m_pSelriNexElements, and draws its bounds with a crosshair straight onto
' the screen. It then waits briefly and refreshes the view to erase them. The recovery routine
' deep-copies the document's page layout into m_FENDEVEXPageLayoutManager under a dated name,
' makes that entry the active node, refreshes the tree and warns the user.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.IO.DirectoryInfo
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework

Partial Public Class TOCWindow
    Inherits System.Windows.Forms.UserControl
    Implements IDockableWindowDef


#Region "Flash function for selected Rows"
    ''' <summary>
    ''' The flash needs exactly one selected row; with none or several it shows a message and stops
    ''' before touching the display.
    ''' </summary>
    Private Sub ButtonFlash_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If DataGridElementList.SelectedRows.Count <> 1 Then
            MsgBox("Please select a single element to edit properties!", MsgBoxStyle.Exclamation, "Select One Element!")
            Exit Sub
        End If

        Dim pMxDoc As IMxDocument
        Dim pActiveView As IActiveView
        Dim pScreenDisplay As IScreenDisplay
        Dim row As DataGridViewRow

        Dim lIndex As Object = Nothing
        Dim pSelriNexElement As IElement

        pMxDoc = TryCast(m_application.Document, IMxDocument)
        pActiveView = pMxDoc.ActiveView
        pScreenDisplay = pActiveView.ScreenDisplay
        ' Grid row 0 maps to item 1 of m_pSelriNexElements. The check above guarantees exactly one
        ' selected row, so the loop yields that row.
        For Each row In DataGridElementList.SelectedRows
            lIndex = row.Index + 1
        Next
        ' This relies on the grid rows being listed in the same order as the collection's items.
        pSelriNexElement = m_pSelriNexElements.Item(lIndex)

        Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope
        pEnv = New EnvelopeClass
        ' QueryBounds fills an envelope supplied by the caller, so pEnv must be created before the
        ' call.
        pSelriNexElement.QueryBounds(pScreenDisplay, pEnv)

        Dim pPoly As IGeometry
        pPoly = General_Functions.Env2Polygon(pEnv)

        Dim vPauseResult As Object

        Dim pPoints As IPointCollection
        Dim pPoint As IPoint
        Dim pLine1, pLine2 As IPolyline
        Dim pGeometry1, pGeometry2 As IGeometry
        pLine1 = New PolylineClass
        pLine2 = New PolylineClass
        pPoints = New PolylineClass
        pPoint = New PointClass
        ' The horizontal line sits at the envelope's vertical centre and spans the whole visible
        ' extent, e.g. LowerLeft.Y = 100 and Height = 40 give y = 120.
        pPoint.PutCoords(pActiveView.Extent.Envelope.LowerLeft.X, pEnv.LowerLeft.Y + (pEnv.Height / 2))
        pPoints.AddPoint(pPoint)
        pPoint = New PointClass
        pPoint.PutCoords(pActiveView.Extent.Envelope.LowerRight.X, pEnv.LowerLeft.Y + (pEnv.Height / 2))
        pPoints.AddPoint(pPoint)
        pLine1 = pPoints
        pGeometry1 = pLine1

        pPoints = New PolylineClass
        pPoint = New PointClass
        ' The vertical line passes through the envelope's horizontal centre and runs from the
        ' bottom to the top of the visible extent.
        pPoint.PutCoords(pEnv.LowerLeft.X + (pEnv.Width / 2), pActiveView.Extent.Envelope.LowerLeft.Y)
        pPoints.AddPoint(pPoint)
        pPoint = New PointClass
        pPoint.PutCoords(pEnv.LowerLeft.X + (pEnv.Width / 2), pActiveView.Extent.Envelope.UpperLeft.Y)
        pPoints.AddPoint(pPoint)
        pLine2 = pPoints
        pGeometry2 = pLine2

        ' Refreshing the foreground and pumping messages first clears any earlier flash before
        ' drawing starts.
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewForeground, Nothing, Nothing)
        System.Windows.Forms.Application.DoEvents()

        ' With no screen cache the graphics go straight to the window, so the later foreground
        ' refresh wipes them.
        pScreenDisplay.StartDrawing(pScreenDisplay.hDC, esriScreenCache.esriNoScreenCache)
        pScreenDisplay.SetSymbol(General_Functions.SimpleRGBFillSymbol(76, 115, 0, 2))
        pScreenDisplay.DrawPolygon(pPoly)
        pScreenDisplay.SetSymbol(General_Functions.SimpleRGBLineSymbol(76, 115, 0, 3))
        pScreenDisplay.DrawPolyline(pGeometry1)
        pScreenDisplay.DrawPolyline(pGeometry2)
        pScreenDisplay.FinishDrawing()

        ' The pause keeps the flash visible for a quarter second; its result is not used.
        vPauseResult = General_Functions.Pause(0.25)
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewForeground, Nothing, Nothing)
        System.Windows.Forms.Application.DoEvents()

    End Sub

#End Region


#Region "Recovery Function"

    Private Sub RecoverFromUnknownActiveLayout()
        Dim strMsg As String
        Dim strLayoutName As String

        Dim pMouseCursor As IMouseCursor
        pMouseCursor = New MouseCursor
        ' The cursor is changed before the layout copy starts.
        pMouseCursor.SetCursor(2)


        'Get a copy of the current layout
        Dim pMlActiveLayoutCopy As IPageLayout
        Dim pMxDoc As IMxDocument
        m_application.StatusBar.Message(0) = "Backing Up Layout..."
        Dim pCurrentLayout As IPageLayout
        Dim pObjectCopy As IObjectCopy

        strLayoutName = "SELRINEX RECOVERED LAYOUT " & Today.Date.ToString

        pMxDoc = CType(m_application.Document, IMxDocument)
        pCurrentLayout = pMxDoc.PageLayout
        pObjectCopy = New ObjectCopyClass
        ' ObjectCopy returns a separate copy, so later edits to the live layout do not change the
        ' backup.
        pMlActiveLayoutCopy = CType(pObjectCopy.Copy(pCurrentLayout), IPageLayout)
        m_FENDEVEXPageLayoutManager.Add(pMlActiveLayoutCopy, strLayoutName)
        Dim strExtractedLayoutKey As String
        ' Keys.Item(Count) reads the last key, which is the new layout only if Add appends at the
        ' end; it is stored as the active node before RefreshTreeView runs.
        strExtractedLayoutKey = CType(m_FENDEVEXPageLayoutManager.Keys.Item(m_FENDEVEXPageLayoutManager.Count), String)
        g_pActiveNodeKey = strExtractedLayoutKey
        RefreshTreeView()

        strMsg = "SELRINEX CRITICAL ISSUE.  PLEASE READ!" & vbCrLf & vbCrLf & _
                     "SelriNex Layout Manager encountered a critical error trying to " & _
                     "determine which layout was active when the MXD was last saved." & vbCrLf & vbCrLf & _
                     "To avoid corrupting the MXD, a copy of the current layout has been " & _
                     "stored in the Page Layouts area with the name: " & strLayoutName & _
                     "." & vbCrLf & vbCrLf & _
                     "If this layout is a duplicate, you may remove it and continue using " & _
                     "the project as you would normally." & vbCrLf & vbCrLf & _
                     "If this layout belongs in a different location, copy/move it to the correct " & _
                     "location and continue using the project as you would normally."
        MsgBox(strMsg, vbCritical, "Selrinex Critical Issue")
        ' The status message is cleared only after the user dismisses the modal warning.
        m_application.StatusBar.Message(0) = ""
    End Sub


#End Region
End Class
