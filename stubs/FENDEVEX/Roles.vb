' Replacement for the maker's element role libraries (FENDEVEXMapSeries, FENDEVEXThemes, FENDEVEXLocator,
' FENDEVEXKey, FENDEVEXSeriesText, FENDEVEXGeoText, FENDEVEXSeriesIndex, FENDEVEXPageIndex,
' FENDEVEXDynamicLegend, FENDEVEXAnchor, FENDEVEXDetailFrame). An element carries a role when the
' property set in its CustomProperty holds a property of the role's name; removing the role removes
' that property. The property pages hold nothing but New: the property sheet shows one tab a page.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

Friend Module Roles
    Public Function RoleValue(ByVal pElement As Object, ByVal sRole As String) As Object
        Dim pProperties As IElementProperties = TryCast(pElement, IElementProperties)
        If pProperties Is Nothing Then Return Nothing
        Dim pSet As IPropertySet = TryCast(pProperties.CustomProperty, IPropertySet)
        If pSet Is Nothing Then Return Nothing
        Return pSet.GetProperty(sRole)
    End Function

    Public Function HasRole(ByVal pElement As Object, ByVal sRole As String) As Boolean
        Return RoleValue(pElement, sRole) IsNot Nothing
    End Function

    Public Sub RemoveRole(ByVal pElement As Object, ByVal sRole As String)
        If HasRole(pElement, sRole) Then DirectCast(DirectCast(pElement, IElementProperties).CustomProperty, IPropertySet).RemoveProperties(sRole)
    End Sub
End Module

Namespace FENDEVEXMapSeries
    Public Class FENDEVEXMapSeriesManager
        Public Function IsMapSeriesFrame(ByVal Frame As IMapFrame) As Boolean
            Return Roles.HasRole(Frame, "MapSeries")
        End Function
        Public Sub RemoveSeriesProperties(ByVal Frame As IMapFrame)
            Roles.RemoveRole(Frame, "MapSeries")
        End Sub
    End Class
    Public Class MapSeriesPropertyPage
    End Class
End Namespace

Namespace FENDEVEXThemes
    Public Class FENDEVEXThematicSeriesManager
        Public Function IsThematicSeriesFrame(ByVal Frame As IMapFrame) As Boolean
            Return Roles.HasRole(Frame, "ThematicSeries")
        End Function
        Public Sub RemoveSeriesProperties(ByVal Frame As IMapFrame)
            Roles.RemoveRole(Frame, "ThematicSeries")
        End Sub
    End Class
    Public Class ThematicSeriesPropertyPage
    End Class
End Namespace

Namespace FENDEVEXLocator
    Public Class FENDEVEXSeriesLocatorManager
        Public Function IsSeriesLocatorFrame(ByVal Frame As IMapFrame) As Boolean
            Return Roles.HasRole(Frame, "SeriesLocator")
        End Function
        Public Sub RemoveLocatorProperties(ByVal Frame As IMapFrame)
            Roles.RemoveRole(Frame, "SeriesLocator")
        End Sub
    End Class
    Public Class SeriesLocatorPropertyPage
    End Class
End Namespace

Namespace FENDEVEXKey
    Public Class FENDEVEXSeriesKeyManager
        Public Function IsSeriesKeyFrame(ByVal Frame As IMapFrame) As Boolean
            Return Roles.HasRole(Frame, "SeriesKey")
        End Function
        Public Sub RemoveKeyProperties(ByVal Frame As IMapFrame)
            Roles.RemoveRole(Frame, "SeriesKey")
        End Sub
    End Class
    Public Class SeriesKeyPropertyPage
    End Class
End Namespace

Namespace FENDEVEXSeriesText
    Public Class FENDEVEXSeriesTextManager
        Public Function IsSeriesTextElement(ByVal Element As ITextElement) As Boolean
            Return Roles.HasRole(Element, "SeriesText")
        End Function
        Public Sub RemoveSeriesTextProperties(ByVal Element As ITextElement)
            Roles.RemoveRole(Element, "SeriesText")
        End Sub
    End Class
    Public Class SeriesTextPropertyPage
    End Class
End Namespace

Namespace FENDEVEXGeoText
    Public Class FENDEVEXGeoTextManager
        Public Function IsGeoTextElement(ByVal Element As ITextElement) As Boolean
            Return Roles.HasRole(Element, "GeoText")
        End Function
        Public Sub RemoveGeoTextProperties(ByVal Element As ITextElement)
            Roles.RemoveRole(Element, "GeoText")
        End Sub
    End Class
    Public Class GeoTextPropertyPage
    End Class
End Namespace

Namespace FENDEVEXSeriesIndex
    Public Class FENDEVEXSeriesIndexManager
        Public Function IsSeriesIndexElement(ByVal Element As IGroupElement) As Boolean
            Return Roles.HasRole(Element, "SeriesIndex")
        End Function
        Public Sub RemoveSeriesIndexProperties(ByVal Element As IGroupElement)
            Roles.RemoveRole(Element, "SeriesIndex")
        End Sub
    End Class
    Public Class SeriesIndexPropertyPage
    End Class
End Namespace

Namespace FENDEVEXPageIndex
    Public Class FENDEVEXPageIndexManager
        Public Function IsPageIndexElement(ByVal Element As IGroupElement) As Boolean
            Return Roles.HasRole(Element, "PageIndex")
        End Function
        Public Sub RemovePageIndexProperties(ByVal Element As IGroupElement)
            Roles.RemoveRole(Element, "PageIndex")
        End Sub
    End Class
    Public Class PageIndexPropertyPage
    End Class
End Namespace

Namespace FENDEVEXDynamicLegend
    Public Class FENDEVEXDynamicLegendManager
        Public Function IsDynamicLegendElement(ByVal Element As IGroupElement) As Boolean
            Return Roles.HasRole(Element, "DynamicLegend")
        End Function
        Public Sub RemoveDynamicLegendProperties(ByVal Element As IGroupElement)
            Roles.RemoveRole(Element, "DynamicLegend")
        End Sub
    End Class
    Public Class DynamicLegendPropertyPage
    End Class
End Namespace

Namespace FENDEVEXAnchor
    Public Class FENDEVEXAnchorManager
        Public Function IsAnchorElement(ByVal Element As IElement) As Boolean
            Return Roles.HasRole(Element, "Anchor")
        End Function
        Public Sub RemoveAnchorProperties(ByVal Element As IElement)
            Roles.RemoveRole(Element, "Anchor")
        End Sub
    End Class
    Public Class AnchorPropertyPage
    End Class
End Namespace

Namespace FENDEVEXDetailFrame
    Public Class FENDEVEXDetailFrameManager
        Public Function IsDetailFrameElement(ByVal Element As IGroupElement) As Boolean
            Return Roles.HasRole(Element, "DetailFrame")
        End Function
        Public Sub RemoveDetailFrameProperties(ByVal Element As IGroupElement)
            Roles.RemoveRole(Element, "DetailFrame")
        End Sub
    End Class
    Public Class DetailFramePropertyPage
    End Class
End Namespace
