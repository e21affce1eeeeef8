' Stand-in for the host's ArcMapUI library (ESRI.ArcGIS.ArcMapUI): the map document and its events, as
' DormeNia calls them. The host stand-in's document implements MxDocument.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

Namespace ESRI.ArcGIS.ArcMapUI

    Public Interface IDocumentEvents_Event
        Event NewDocument()
        Event OpenDocument()
        Event CloseDocument()
        Event MapsChanged()
    End Interface

    Public Interface IMxDocument
        Property PageLayout() As IPageLayout
        ReadOnly Property FocusMap() As IMap
        ReadOnly Property ActiveView() As IActiveView
    End Interface

    Public Interface MxDocument
        Inherits IMxDocument, IDocument, IDocumentEvents_Event
    End Interface

End Namespace
