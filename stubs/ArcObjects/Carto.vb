' Stand-in for the host's Carto library (ESRI.ArcGIS.Carto): a page layout holding map frames, text and
' group elements, maps with layers, and the active view events; only what DormeNia, the FENDEVEX
' replacement and the host stand-in call.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto

    Public Enum esriViewDrawPhase
        esriViewForeground = 32
    End Enum

    Public Interface IActiveViewEvents_Event
        Event ItemAdded(ByVal Item As Object)
        Event FocusMapChanged()
    End Interface

    Public Interface IActiveView
        ReadOnly Property ScreenDisplay() As IScreenDisplay
        ReadOnly Property Extent() As IEnvelope
        Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)
        Sub Refresh()
    End Interface

    Public Interface IElement
        ''' <summary>
        ''' In this stub the geometry is always an envelope. In ArcObjects, IElement.Geometry is an
        ''' IGeometry, so an element can also have a point, polyline or polygon shape.
        ''' </summary>
        Property Geometry() As IEnvelope
        Sub QueryBounds(ByVal Display As IDisplay, ByVal Bounds As IEnvelope)
    End Interface

    Public Interface IElementProperties
        Property Name() As String
        Property CustomProperty() As Object
    End Interface

    Public Interface IMapFrame
        Inherits IElement
    End Interface

    Public Interface ITextElement
        Inherits IElement
        Property Text() As String
    End Interface

    Public Interface IGroupElement
        Inherits IElement
        ReadOnly Property ElementCount() As Integer
        ReadOnly Property Element(ByVal Index As Integer) As IElement
        Sub AddElement(ByVal Element As IElement)
    End Interface

    Public Interface IEnumElement
        Sub Reset()
        Function [Next]() As IElement
    End Interface

    Public Interface IGraphicsContainer
        Sub Reset()
        Function [Next]() As IElement
        Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
    End Interface

    Public Interface IPageLayout
        Inherits IGraphicsContainer, IActiveView
    End Interface

    Public Interface IDocumentDirty
        Sub SetDirty()
    End Interface

    ''' <summary>What map frames, text and group elements share: a name, bounds and a custom property.</summary>
    Public MustInherit Class Element
        Implements IElement, IElementProperties, ICloneable
        Public Property Name() As String = "" Implements IElementProperties.Name
        Public Property CustomProperty() As Object Implements IElementProperties.CustomProperty
        Public Property Geometry() As IEnvelope = New EnvelopeClass Implements IElement.Geometry

        ''' <summary>
        ''' The Display argument is ignored, and the bounds are just the stored envelope. ArcObjects
        ''' works the bounds out on that display with the element's symbology, so a text element's
        ''' bounds follow its font size.
        ''' </summary>
        Public Sub QueryBounds(ByVal Display As IDisplay, ByVal Bounds As IEnvelope) Implements IElement.QueryBounds
            Bounds.PutCoords(Geometry.XMin, Geometry.YMin, Geometry.XMax, Geometry.YMax)
        End Sub

        Public Overridable Function Clone() As Object Implements ICloneable.Clone
            Dim pCopy As Element = DirectCast(MemberwiseClone(), Element)
            pCopy.Geometry = New EnvelopeClass
            pCopy.Geometry.PutCoords(Geometry.XMin, Geometry.YMin, Geometry.XMax, Geometry.YMax)
            If TypeOf CustomProperty Is ICloneable Then pCopy.CustomProperty = DirectCast(CustomProperty, ICloneable).Clone()
            Return pCopy
        End Function
    End Class

    Public Class MapFrame
        Inherits Element
        Implements IMapFrame
    End Class

    Public Class TextElement
        Inherits Element
        Implements ITextElement
        Public Property Text() As String = "" Implements ITextElement.Text
    End Class

    Public Class GroupElement
        Inherits Element
        Implements IGroupElement
        Private m_elements As New List(Of IElement)

        Public ReadOnly Property ElementCount() As Integer Implements IGroupElement.ElementCount
            Get
                Return m_elements.Count
            End Get
        End Property

        Public ReadOnly Property Element(ByVal Index As Integer) As IElement Implements IGroupElement.Element
            Get
                Return m_elements(Index)
            End Get
        End Property

        Public Sub AddElement(ByVal Element As IElement) Implements IGroupElement.AddElement
            m_elements.Add(Element)
        End Sub

        Public Overrides Function Clone() As Object
            Dim pCopy As GroupElement = DirectCast(MyBase.Clone(), GroupElement)
            pCopy.m_elements = m_elements.ConvertAll(Function(e) DirectCast(DirectCast(e, ICloneable).Clone(), IElement))
            Return pCopy
        End Function
    End Class

    ''' <summary>
    ''' A page of the given size in page units with its elements in drawing order. Next walks them from
    ''' the last Reset. Refreshing erases what was drawn straight on the screen display.
    ''' </summary>
    Public Class PageLayout
        Implements IPageLayout, IActiveViewEvents_Event, ICloneable
        Private m_elements As New List(Of IElement)
        Private m_cursor As Integer
        Private m_display As New ScreenDisplay
        Public Property Width As Double = 8.5
        Public Property Height As Double = 11

        Public Event ItemAdded(ByVal Item As Object) Implements IActiveViewEvents_Event.ItemAdded
        Public Event FocusMapChanged() Implements IActiveViewEvents_Event.FocusMapChanged
        ''' <summary>Raised by Refresh and PartialRefresh so that the host's view repaints.</summary>
        Public Event Refreshed As EventHandler

        Public ReadOnly Property Elements As IList(Of IElement)
            Get
                Return m_elements
            End Get
        End Property

        Public Sub Reset() Implements IGraphicsContainer.Reset
            m_cursor = 0
        End Sub

        Public Function [Next]() As IElement Implements IGraphicsContainer.Next
            If m_cursor >= m_elements.Count Then Return Nothing
            m_cursor += 1
            Return m_elements(m_cursor - 1)
        End Function

        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            m_elements.Add(Element)
        End Sub

        Public ReadOnly Property ScreenDisplay() As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return m_display
            End Get
        End Property

        Public ReadOnly Property Extent() As IEnvelope Implements IActiveView.Extent
            Get
                Dim pEnv As New EnvelopeClass
                pEnv.PutCoords(0, 0, Width, Height)
                Return pEnv
            End Get
        End Property

        ''' <summary>
        ''' The phase, data and envelope arguments are ignored. A partial refresh clears everything
        ''' drawn on the screen display and repaints the whole page, whereas ArcObjects redraws only
        ''' the given phase within the given envelope.
        ''' </summary>
        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope) Implements IActiveView.PartialRefresh
            Refresh()
        End Sub

        Public Sub Refresh() Implements IActiveView.Refresh
            m_display.Clear()
            RaiseEvent Refreshed(Me, EventArgs.Empty)
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Dim pCopy As New PageLayout With {.Width = Width, .Height = Height}
            pCopy.m_elements = m_elements.ConvertAll(Function(e) DirectCast(DirectCast(e, ICloneable).Clone(), IElement))
            Return pCopy
        End Function
    End Class

    Public Interface ILayer
        Property Name() As String
    End Interface

    Public Interface ILayerExtensions
        ReadOnly Property ExtensionCount() As Integer
        ReadOnly Property Extension(ByVal Index As Integer) As Object
        Sub AddExtension(ByVal ext As Object)
        Sub RemoveExtension(ByVal Index As Integer)
    End Interface

    Public Class FeatureLayer
        Implements ILayer, ILayerExtensions
        Private ReadOnly m_extensions As New List(Of Object)
        Public Property Name() As String = "" Implements ILayer.Name

        Public ReadOnly Property ExtensionCount() As Integer Implements ILayerExtensions.ExtensionCount
            Get
                Return m_extensions.Count
            End Get
        End Property

        Public ReadOnly Property Extension(ByVal Index As Integer) As Object Implements ILayerExtensions.Extension
            Get
                Return m_extensions(Index)
            End Get
        End Property

        Public Sub AddExtension(ByVal ext As Object) Implements ILayerExtensions.AddExtension
            m_extensions.Add(ext)
        End Sub

        Public Sub RemoveExtension(ByVal Index As Integer) Implements ILayerExtensions.RemoveExtension
            m_extensions.RemoveAt(Index)
        End Sub
    End Class

    Public Interface IMap
        Sub AddLayer(ByVal Layer As ILayer)
    End Interface

    ''' <summary>A map: adding a layer raises ItemAdded (nothing reads a map's layers back).</summary>
    Public Class Map
        Implements IMap, IActiveViewEvents_Event
        Public Event ItemAdded(ByVal Item As Object) Implements IActiveViewEvents_Event.ItemAdded
        Public Event FocusMapChanged() Implements IActiveViewEvents_Event.FocusMapChanged

        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            RaiseEvent ItemAdded(Layer)
        End Sub
    End Class

End Namespace
