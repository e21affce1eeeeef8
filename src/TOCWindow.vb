' Defines a COM-creatable class that implements the ArcGIS IDockableWindowDef interface, which is
' the contract ArcMap uses to describe a dockable window it can host.
Imports System.Data.OleDb

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesOleDB
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display

Imports FENDEVEXPageLayouts
Imports FENDEVEXSeriesLayouts
Imports FENDEVEXBookLayouts
Imports FENDEVEXMapSeries.FENDEVEXDataDrivenPages
Imports FENDEVEXMapSeries.MLCDDPIndexLayer
Imports FENDEVEXThemes.UniqueValueText
Imports FENDEVEXLocator.Locator
Imports FENDEVEXKey.AreaLabels
Imports FENDEVEXSeriesText.CornerFrame
Imports FENDEVEXSeriesText.CornerAddressFrame
Imports FENDEVEXSeriesText.MultiRowFrame
Imports FENDEVEXSeriesIndex.NorthArrowIndex
Imports FENDEVEXSeriesIndex.ScaleBarIndex
Imports FENDEVEXSeriesIndex.DateIndex
Imports FENDEVEXSeriesIndex.DefaultIndexElements
Imports FENDEVEXSeriesIndex.GroupElementsIndex
Imports FENDEVEXSeriesText.EditableText
Imports FENDEVEXSeriesText.EditableTextFrameElement
Imports FENDEVEXSeriesText.TextIndex
Imports FENDEVEXPageIndex.BooklistFrame
Imports FENDEVEXGeoText.GeographicTextFormatting
Imports FENDEVEXGeoText.FeatureTextFormatting
Imports FENDEVEXDynamicLegend.DynamicLegendFrame
Imports FENDEVEXAnchor.Anchor
Imports FENDEVEXDetailFrame.DetailFrame
Imports FENDEVEXExceptionHandler.cExceptionHandler

''' <summary>
''' The three GUIDs are, in order, the class ID, the COM interface ID and the events interface ID
''' that ComClass exposes. They and the ProgId are what COM registration records and what clients
''' look up, so changing any of them leaves existing registrations and references pointing at
''' nothing.
''' </summary>
<ComClass("F5B05993-4898-461E-BD8C-DC3A3B13E47C", "2B928374-2ED8-4843-8980-8BD02CCE0ACD", "C0917A74-02D3-4F17-BC2D-2887027FE28D"), _
 System.Runtime.InteropServices.ProgId("DormeNia.TOCWindow")> _
Public Class TOCWindow
    Implements IDockableWindowDef

End Class
