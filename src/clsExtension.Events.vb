Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework

''' <summary>
''' The extension's hold on the application and document, and the document, layout and map event
''' sources its handlers are joined to. Assigning a source joins the handlers that name it.
''' </summary>
Partial Public Class clsExtension

    Private m_application As IApplication
    Private m_MXDoc As IMxDocument
    Private WithEvents m_docEvents As IDocumentEvents_Event
    Private WithEvents m_LayoutEvents As IActiveViewEvents_Event
    Private WithEvents m_MapEvents As IActiveViewEvents_Event

    Private Sub SetUpDocumentEvent(ByVal myDocument As IDocument)
        m_docEvents = CType(myDocument, IDocumentEvents_Event)
    End Sub

    Private Sub SetUpLayoutEvent(ByVal myPageLayout As IPageLayout)
        m_LayoutEvents = CType(myPageLayout, IActiveViewEvents_Event)
    End Sub

    Private Sub SetUpMapEvent(ByVal myMap As IMap)
        m_MapEvents = CType(myMap, IActiveViewEvents_Event)
    End Sub

End Class
