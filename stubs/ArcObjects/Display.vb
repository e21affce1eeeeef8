' Stand-in for the host's Display library (ESRI.ArcGIS.Display): colours, simple symbols and a screen
' display that draws on the host's view (when the host gives it one) and keeps a log of what it drew.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
    End Enum

    Public Enum esriSimpleFillStyle
        esriSFSSolid = 0
        esriSFSNull = 1
    End Enum

    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
    End Enum

    Public Enum esriScreenCache
        esriNoScreenCache = -2
    End Enum

    Public Interface IColor
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red() As Integer
        Property Green() As Integer
        Property Blue() As Integer
    End Interface

    Public Class RgbColor
        Implements IRgbColor
        Public Property Red() As Integer Implements IRgbColor.Red
        Public Property Green() As Integer Implements IRgbColor.Green
        Public Property Blue() As Integer Implements IRgbColor.Blue
    End Class

    Public Interface ISymbol
    End Interface

    Public Interface ISimpleLineSymbol
        Inherits ISymbol
        Property Color() As IColor
        Property Style() As esriSimpleLineStyle
        Property Width() As Double
    End Interface

    Public Interface ISimpleFillSymbol
        Inherits ISymbol
        Property Color() As IColor
        Property Style() As esriSimpleFillStyle
        Property Outline() As ISimpleLineSymbol
    End Interface

    Public Interface ISimpleMarkerSymbol
        Inherits ISymbol
        Property Color() As IColor
        Property Style() As esriSimpleMarkerStyle
        Property Size() As Double
    End Interface

    Public Class SimpleLineSymbol
        Implements ISimpleLineSymbol
        Public Property Color() As IColor Implements ISimpleLineSymbol.Color
        Public Property Style() As esriSimpleLineStyle Implements ISimpleLineSymbol.Style
        Public Property Width() As Double Implements ISimpleLineSymbol.Width
    End Class

    Public Class SimpleFillSymbol
        Implements ISimpleFillSymbol
        Public Property Color() As IColor Implements ISimpleFillSymbol.Color
        Public Property Style() As esriSimpleFillStyle Implements ISimpleFillSymbol.Style
        Public Property Outline() As ISimpleLineSymbol Implements ISimpleFillSymbol.Outline
    End Class

    Public Class SimpleMarkerSymbol
        Implements ISimpleMarkerSymbol
        Public Property Color() As IColor Implements ISimpleMarkerSymbol.Color
        Public Property Style() As esriSimpleMarkerStyle Implements ISimpleMarkerSymbol.Style
        Public Property Size() As Double Implements ISimpleMarkerSymbol.Size
    End Class

    Public Interface IDisplay
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
        ReadOnly Property hDC() As Integer
        Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short)
        Sub SetSymbol(ByVal sym As ISymbol)
        Sub DrawPolygon(ByVal Geometry As IGeometry)
        Sub DrawPolyline(ByVal Geometry As IGeometry)
        Sub FinishDrawing()
    End Interface

    ''' <summary>A shape drawn on the screen display, with the symbol it was drawn in.</summary>
    Public Class DrawnShape
        Public Property Geometry As IGeometry
        Public Property Symbol As ISymbol
    End Class

    ''' <summary>
    ''' Keeps what was drawn since the last refresh in Drawn, writes each shape to the trace and asks
    ''' the host's view (View) to repaint so that it shows them; Clear is the refresh that erases them.
    ''' </summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay
        Private m_symbol As ISymbol
        Public ReadOnly Property Drawn As New List(Of DrawnShape)
        Public Property View As System.Windows.Forms.Control

        ''' <summary>
        ''' In this stub, hDC gives the window handle of View, or 0 when there is no view or its
        ''' handle is not created yet. The real screen display gives a device context here.
        ''' </summary>
        Public ReadOnly Property hDC() As Integer Implements IScreenDisplay.hDC
            Get
                If View Is Nothing OrElse Not View.IsHandleCreated Then Return 0
                Return View.Handle.ToInt32
            End Get
        End Property

        ''' <summary>
        ''' This does nothing in this stub, so no drawing session is opened and both arguments are
        ''' ignored. The real display starts drawing to the given device context here.
        ''' </summary>
        Public Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short) Implements IScreenDisplay.StartDrawing
        End Sub

        Public Sub SetSymbol(ByVal sym As ISymbol) Implements IScreenDisplay.SetSymbol
            m_symbol = sym
        End Sub

        ''' <summary>
        ''' Nothing is rendered here. The shape is logged with whatever symbol was last set, and it
        ''' only appears if the view paints the Drawn list.
        ''' </summary>
        Private Sub Draw(ByVal sKind As String, ByVal Geometry As IGeometry)
            Drawn.Add(New DrawnShape With {.Geometry = Geometry, .Symbol = m_symbol})
            Dim pEnv As IEnvelope = Geometry.Envelope
            Trace.WriteLine(String.Format("{0} ({1}, {2}) - ({3}, {4})", sKind, pEnv.XMin, pEnv.YMin, pEnv.XMax, pEnv.YMax), "ScreenDisplay")
        End Sub

        Public Sub DrawPolygon(ByVal Geometry As IGeometry) Implements IScreenDisplay.DrawPolygon
            Draw("Polygon", Geometry)
        End Sub

        Public Sub DrawPolyline(ByVal Geometry As IGeometry) Implements IScreenDisplay.DrawPolyline
            Draw("Polyline", Geometry)
        End Sub

        ''' <summary>
        ''' Here this only repaints View. The real display closes the drawing session opened by
        ''' StartDrawing.
        ''' </summary>
        Public Sub FinishDrawing() Implements IScreenDisplay.FinishDrawing
            If View IsNot Nothing Then View.Refresh()
        End Sub

        Public Sub Clear()
            Drawn.Clear()
            If View IsNot Nothing Then View.Invalidate()
        End Sub
    End Class

End Namespace
