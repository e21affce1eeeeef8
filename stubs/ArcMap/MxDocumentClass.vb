' Host stand-in: the map document. One object for the whole session whose page layout, focus map and
' type change with New, Open and Save, and which raises the document events.
Public Class MxDocumentClass
    Implements MxDocument, IDocumentDirty

    Private m_pageLayout As IPageLayout
    Private m_type As esriDocumentType
    Private ReadOnly m_commandBars As CommandBars
    Public Property Path As String = ""
    Public Property Map As New Map

    Public Event NewDocument() Implements IDocumentEvents_Event.NewDocument
    Public Event OpenDocument() Implements IDocumentEvents_Event.OpenDocument
    Public Event CloseDocument() Implements IDocumentEvents_Event.CloseDocument
    Public Event MapsChanged() Implements IDocumentEvents_Event.MapsChanged
    ''' <summary>Raised when the document is given another page layout, so that the view shows it.</summary>
    Public Event PageLayoutReplaced As EventHandler

    Public Sub New(ByVal pApp As ArcMapApplication)
        m_commandBars = New CommandBars(pApp)
        m_pageLayout = New PageLayout
    End Sub

    Public Sub Reset(ByVal pPageLayout As IPageLayout, ByVal eType As esriDocumentType, ByVal sPath As String)
        m_type = eType
        Path = sPath
        If pPageLayout IsNot m_pageLayout Then
            Map = New Map
            PageLayout = pPageLayout
        End If
    End Sub

    Public Sub RaiseNewDocument()
        RaiseEvent NewDocument()
    End Sub

    Public Sub RaiseOpenDocument()
        RaiseEvent OpenDocument()
    End Sub

    Public Sub RaiseCloseDocument()
        RaiseEvent CloseDocument()
    End Sub

    Public Property PageLayout() As IPageLayout Implements IMxDocument.PageLayout
        Get
            Return m_pageLayout
        End Get
        Set(ByVal value As IPageLayout)
            m_pageLayout = value
            RaiseEvent PageLayoutReplaced(Me, EventArgs.Empty)
        End Set
    End Property

    Public ReadOnly Property FocusMap() As IMap Implements IMxDocument.FocusMap
        Get
            Return Map
        End Get
    End Property

    Public ReadOnly Property ActiveView() As IActiveView Implements IMxDocument.ActiveView
        Get
            Return m_pageLayout
        End Get
    End Property

    Public ReadOnly Property Type() As esriDocumentType Implements IDocument.Type
        Get
            Return m_type
        End Get
    End Property

    Public ReadOnly Property CommandBars() As ICommandBars Implements IDocument.CommandBars
        Get
            Return m_commandBars
        End Get
    End Property

    ''' <summary>The host stand-in keeps no unsaved-changes state: it never asks to save.</summary>
    Public Sub SetDirty() Implements IDocumentDirty.SetDirty
    End Sub
End Class
