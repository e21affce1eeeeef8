Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module General_Functions
    ''' <summary>
    ''' These globals are read and written by DormeNiaManager for automation clients, so a change
    ''' here is seen there directly.
    ''' </summary>
    Public g_pActiveNodeKey As String
	Public g_bListPages As Boolean
	Public g_lListPagesMaximum As Integer
	Public g_bActivateOnSingleClick As Object
	Public g_bUseSimplifiedTOC As Boolean
	''' <summary>
	''' The Layouts window that DormeNiaManager and the extension act on; OnCreate sets it.
	''' </summary>
	Public g_pfrmTOCTab As TOCWindow
	''' <summary>
	''' Busy-waits for Seconds, which may be fractional, and pumps the message loop with DoEvents so
	''' the UI keeps responding. Other event handlers can run during the wait. Always returns True.
	''' </summary>
	Public Function Pause(ByRef Seconds As Double) As Object
		Pause = True
		Dim oLength As Object = Seconds
		Dim oStart As Object = VB.Timer
		Do While VB.Timer < oStart + oLength
			System.Windows.Forms.Application.DoEvents()
		Loop 
		Pause = True
	End Function
	
	
	''' <summary>
	''' The fill style is null, so only the outline is drawn and the interior stays transparent. R,
	''' G and B each take 0 to 255 and default to black.
	''' </summary>
	Public Function SimpleRGBOutlineSymbol(Optional ByVal R As Integer = 0, Optional ByVal G As Integer = 0, Optional ByVal B As Integer = 0, Optional ByVal Width As Long = 2) As ESRI.ArcGIS.Display.ISymbol
		'*********************************************************************
		'Procedure: SimpleRGBOutlineSymbol()
		'Purpose:   Create a simple outline symbol with the desired RGB combination and line weight
		'Made:      7-3-2005
		'
		
		Dim pflSimpleFillSymbol As ESRI.ArcGIS.Display.ISimpleFillSymbol
		Dim plnOutline As ESRI.ArcGIS.Display.ISimpleLineSymbol
		Dim pclrRGBSource As ESRI.ArcGIS.Display.IRgbColor
		
		'Must create with new keyword
		pclrRGBSource = New ESRI.ArcGIS.Display.RgbColor
		pclrRGBSource.Red = R
		pclrRGBSource.Green = G
		pclrRGBSource.Blue = B
		
		'
		plnOutline = New ESRI.ArcGIS.Display.SimpleLineSymbol
		plnOutline.Color = pclrRGBSource
		plnOutline.Style = ESRI.ArcGIS.Display.esriSimpleLineStyle.esriSLSSolid
		plnOutline.Width = Width
		
		pflSimpleFillSymbol = New ESRI.ArcGIS.Display.SimpleFillSymbol
		pflSimpleFillSymbol.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSNull
		pflSimpleFillSymbol.Outline = plnOutline
		
		SimpleRGBOutlineSymbol = pflSimpleFillSymbol
	End Function
	
	''' <summary>
	''' Fill and outline share one colour, so the outline only adds width to the shape's edge.
	''' </summary>
	Public Function SimpleRGBFillSymbol(Optional ByVal R As Integer = 0, Optional ByVal G As Integer = 0, Optional ByVal B As Integer = 0, Optional ByVal Width As Long = 2) As ESRI.ArcGIS.Display.ISymbol
		'*********************************************************************
		'Procedure: SimpleRGBFillSymbol()
		'Purpose:   Create a simple filled symbol with the desired RGB combination and line weight
		'Made:      7-25-2005
		'
		
		Dim pflSimpleFillSymbol As ESRI.ArcGIS.Display.ISimpleFillSymbol
		Dim plnOutline As ESRI.ArcGIS.Display.ISimpleLineSymbol
		Dim pclrRGBSource As ESRI.ArcGIS.Display.IRgbColor
		
		'Must create with new keyword
		pclrRGBSource = New ESRI.ArcGIS.Display.RgbColor
		pclrRGBSource.Red = R
		pclrRGBSource.Green = G
		pclrRGBSource.Blue = B
		
		'
		plnOutline = New ESRI.ArcGIS.Display.SimpleLineSymbol
		plnOutline.Color = pclrRGBSource
		plnOutline.Style = ESRI.ArcGIS.Display.esriSimpleLineStyle.esriSLSSolid
		plnOutline.Width = Width
		
		pflSimpleFillSymbol = New ESRI.ArcGIS.Display.SimpleFillSymbol
		pflSimpleFillSymbol.Color = pclrRGBSource
		pflSimpleFillSymbol.Style = ESRI.ArcGIS.Display.esriSimpleFillStyle.esriSFSSolid
		pflSimpleFillSymbol.Outline = plnOutline
		
		SimpleRGBFillSymbol = pflSimpleFillSymbol
	End Function
	
	
	''' <summary>
	''' Returns the line symbol on its own, with no fill wrapper.
	''' </summary>
	Public Function SimpleRGBLineSymbol(Optional ByVal R As Integer = 0, Optional ByVal G As Integer = 0, Optional ByVal B As Integer = 0, Optional ByVal Width As Long = 2) As ESRI.ArcGIS.Display.ISymbol
		'*********************************************************************
		'Procedure: SimpleRGBLineSymbol()
		'Purpose:   Create a simple line symbol with the desired RGB combination and line weight
		'Made:      7-25-2005
		'
		
		
		Dim plnOutline As ESRI.ArcGIS.Display.ISimpleLineSymbol
		Dim pclrRGBSource As ESRI.ArcGIS.Display.IRgbColor
		
		'Must create with new keyword
		pclrRGBSource = New ESRI.ArcGIS.Display.RgbColor
		pclrRGBSource.Red = R
		pclrRGBSource.Green = G
		pclrRGBSource.Blue = B
		
		plnOutline = New ESRI.ArcGIS.Display.SimpleLineSymbol
		plnOutline.Color = pclrRGBSource
		plnOutline.Style = ESRI.ArcGIS.Display.esriSimpleLineStyle.esriSLSSolid
		plnOutline.Width = Width
		
		SimpleRGBLineSymbol = plnOutline
	End Function
	
	''' <summary>
	''' Size sets the circle marker's size. This symbol has no line weight.
	''' </summary>
	Public Function SimpleRGBPointSymbol(Optional ByVal R As Integer = 0, Optional ByVal G As Integer = 0, Optional ByVal B As Integer = 0, Optional ByVal Size As Long = 5) As ESRI.ArcGIS.Display.ISymbol
		'*********************************************************************
		'Procedure: SimpleRGBPointSymbol()
		'Purpose:   Create a simple point symbol with the desired RGB combination and line weight
		'Made:      7-2-2005
		'
		
		Dim pptSimpleMarkerSymbol As ESRI.ArcGIS.Display.ISimpleMarkerSymbol
		Dim pclrRGBSource As ESRI.ArcGIS.Display.IRgbColor
		
		'Must create with new keyword
		pclrRGBSource = New ESRI.ArcGIS.Display.RgbColor
		pclrRGBSource.Red = R
		pclrRGBSource.Green = G
		pclrRGBSource.Blue = B
		
		'
		pptSimpleMarkerSymbol = New ESRI.ArcGIS.Display.SimpleMarkerSymbol
		pptSimpleMarkerSymbol.Color = pclrRGBSource
		pptSimpleMarkerSymbol.Style = ESRI.ArcGIS.Display.esriSimpleMarkerStyle.esriSMSCircle
		pptSimpleMarkerSymbol.Size = Size
		
		SimpleRGBPointSymbol = pptSimpleMarkerSymbol
	End Function
	
	''' <summary>
	''' Polygon implements ISegmentCollection, which provides SetRectangle to build the closed
	''' rectangle ring from the envelope's corners.
	''' </summary>
	Public Function Env2Polygon(ByVal pEnv As ESRI.ArcGIS.Geometry.IEnvelope) As ESRI.ArcGIS.Geometry.IPolygon
		Dim pProxy As ESRI.ArcGIS.Geometry.ISegmentCollection
		
		'convert envelop to polygon (using proxy class)
		pProxy = New ESRI.ArcGIS.Geometry.Polygon
		pProxy.SetRectangle(pEnv)
		Env2Polygon = pProxy
	End Function
End Module
