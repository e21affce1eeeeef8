' Stand-in for the host's Geometry library (ESRI.ArcGIS.Geometry): plain page-unit geometry with only the
' members that DormeNia and the host stand-in call.
Imports System.Collections.Generic

Namespace ESRI.ArcGIS.Geometry

    Public Interface IGeometry
        ReadOnly Property Envelope() As IEnvelope
    End Interface

    Public Interface IPoint
        Property X() As Double
        Property Y() As Double
        Sub PutCoords(ByVal X As Double, ByVal Y As Double)
    End Interface

    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin() As Double
        Property YMin() As Double
        Property XMax() As Double
        Property YMax() As Double
        ReadOnly Property Width() As Double
        ReadOnly Property Height() As Double
        ReadOnly Property LowerLeft() As IPoint
        ReadOnly Property LowerRight() As IPoint
        ReadOnly Property UpperLeft() As IPoint
        Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount() As Integer
        ReadOnly Property Point(ByVal i As Integer) As IPoint
        Sub AddPoint(ByVal inPoint As IPoint)
    End Interface

    Public Interface IPolyline
        Inherits IGeometry
    End Interface

    Public Interface IPolygon
        Inherits IGeometry
    End Interface

    Public Interface ISegmentCollection
        Sub SetRectangle(ByVal inEnvelope As IEnvelope)
    End Interface

    Public Class PointClass
        Implements IPoint
        Public Property X() As Double Implements IPoint.X
        Public Property Y() As Double Implements IPoint.Y
        Public Sub PutCoords(ByVal X As Double, ByVal Y As Double) Implements IPoint.PutCoords
            Me.X = X
            Me.Y = Y
        End Sub
    End Class

    Public Class EnvelopeClass
        Implements IEnvelope
        ''' <summary>
        ''' A new EnvelopeClass here has all four coordinates at 0. A new real envelope is empty,
        ''' with NaN coordinates.
        ''' </summary>
        Public Property XMin() As Double Implements IEnvelope.XMin
        Public Property YMin() As Double Implements IEnvelope.YMin
        Public Property XMax() As Double Implements IEnvelope.XMax
        Public Property YMax() As Double Implements IEnvelope.YMax
        Public ReadOnly Property Width() As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
        End Property
        Public ReadOnly Property Height() As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
        End Property
        Private Function Corner(ByVal X As Double, ByVal Y As Double) As IPoint
            Dim pPoint As New PointClass
            pPoint.PutCoords(X, Y)
            Return pPoint
        End Function
        Public ReadOnly Property LowerLeft() As IPoint Implements IEnvelope.LowerLeft
            Get
                Return Corner(XMin, YMin)
            End Get
        End Property
        Public ReadOnly Property LowerRight() As IPoint Implements IEnvelope.LowerRight
            Get
                Return Corner(XMax, YMin)
            End Get
        End Property
        Public ReadOnly Property UpperLeft() As IPoint Implements IEnvelope.UpperLeft
            Get
                Return Corner(XMin, YMax)
            End Get
        End Property
        Public Sub PutCoords(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = XMin
            Me.YMin = YMin
            Me.XMax = XMax
            Me.YMax = YMax
        End Sub
        Public ReadOnly Property Envelope() As IEnvelope Implements IGeometry.Envelope
            Get
                Return Me
            End Get
        End Property
    End Class

    ''' <summary>A path of points; Polygon closes its ring when drawn.</summary>
    Public Class PolylineClass
        Implements IPolyline, IPointCollection
        Protected ReadOnly m_points As New List(Of IPoint)
        Public ReadOnly Property PointCount() As Integer Implements IPointCollection.PointCount
            Get
                Return m_points.Count
            End Get
        End Property
        Public ReadOnly Property Point(ByVal i As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return m_points(i)
            End Get
        End Property
        Public Sub AddPoint(ByVal inPoint As IPoint) Implements IPointCollection.AddPoint
            m_points.Add(inPoint)
        End Sub
        Public ReadOnly Property Envelope() As IEnvelope Implements IGeometry.Envelope
            Get
                Dim pEnv As New EnvelopeClass
                ' With no points, this stub returns a 0,0,0,0 envelope, where the real geometry
                ' gives an empty one.
                If m_points.Count = 0 Then Return pEnv
                pEnv.PutCoords(m_points.Min(Function(p) p.X), m_points.Min(Function(p) p.Y), m_points.Max(Function(p) p.X), m_points.Max(Function(p) p.Y))
                Return pEnv
            End Get
        End Property
    End Class

    Public Class Polygon
        Inherits PolylineClass
        Implements IPolygon, ISegmentCollection
        ''' <summary>
        ''' This stub keeps just the four corners, clockwise from the lower left, so PointCount is
        ''' 4. The real polygon also stores the closing point that repeats the first.
        ''' </summary>
        Public Sub SetRectangle(ByVal inEnvelope As IEnvelope) Implements ISegmentCollection.SetRectangle
            m_points.Clear()
            m_points.Add(inEnvelope.LowerLeft)
            m_points.Add(inEnvelope.UpperLeft)
            m_points.Add(New PointClass With {.X = inEnvelope.XMax, .Y = inEnvelope.YMax})
            m_points.Add(inEnvelope.LowerRight)
        End Sub
    End Class

End Namespace
