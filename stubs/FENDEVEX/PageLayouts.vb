' Replacement for the maker's FENDEVEXPageLayouts and FENDEVEXSeriesLayouts libraries: the page layout
' and map series layout lists, with only the members the Layouts window calls.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Carto

''' <summary>What the page layout and series layout managers share: one list of stored layouts.</summary>
Public MustInherit Class FENDEVEXLayoutListManager
    Public Enum FENDEVEX_Move
        FENDEVEX_Move_Up = 0
        FENDEVEX_Move_Down = 1
        FENDEVEX_Move_Top = 2
        FENDEVEX_Move_Bottom = 3
    End Enum

    Private ReadOnly m_list As List(Of StoredLayout)
    Private ReadOnly m_prefix As String

    Friend Sub New(ByVal pList As List(Of StoredLayout), ByVal sPrefix As String)
        m_list = pList
        m_prefix = sPrefix
    End Sub

    Friend Function Entry(ByVal Key As String) As StoredLayout
        Return LayoutStore.Find(m_list, Key)
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return m_list.Count
        End Get
    End Property

    Public ReadOnly Property Keys() As Collection
        Get
            Return LayoutStore.Keys(m_list)
        End Get
    End Property

    Public ReadOnly Property Name(ByVal Key As String) As String
        Get
            Return Entry(Key).Name
        End Get
    End Property

    ''' <summary>A blank layout named sName followed by the number of its key.</summary>
    Protected Sub AddBlank(ByVal sName As String)
        Dim pItem As StoredLayout = LayoutStore.AddEntry(m_list, m_prefix, Nothing, New PageLayout)
        pItem.Name = sName & pItem.Key.Substring(m_prefix.Length)
    End Sub

    Public Sub Add(ByVal Layout As IPageLayout, ByVal Name As String)
        LayoutStore.AddEntry(m_list, m_prefix, Name, Layout)
    End Sub

    ''' <summary>Puts a copy of the stored layout into the document.</summary>
    Public Sub Activate(ByVal Key As String)
        LayoutStore.Document.PageLayout = LayoutStore.CopyOf(Entry(Key).Layout)
    End Sub

    ''' <summary>Stores a copy of the document's layout under the key.</summary>
    Public Sub Update(ByVal Key As String)
        Entry(Key).Layout = LayoutStore.CopyOf(LayoutStore.Document.PageLayout)
    End Sub

    Public Function Copy(ByVal Key As String) As IPageLayout
        Return LayoutStore.CopyOf(Entry(Key).Layout)
    End Function

    Public Sub Remove(ByVal Key As String)
        m_list.Remove(Entry(Key))
    End Sub

    Public Sub Rename(ByVal Key As String, ByVal Name As String)
        Entry(Key).Name = Name
    End Sub

    Protected Sub MoveEntry(ByVal Key As String, ByVal Move As FENDEVEX_Move)
        LayoutStore.Move(m_list, Key, Move)
    End Sub
End Class

Namespace FENDEVEXPageLayouts

    Public Class FENDEVEXPageLayoutManager
        Inherits FENDEVEXLayoutListManager

        Public Sub New()
            MyBase.New(LayoutStore.Pages, "PageLayout")
        End Sub

        ''' <summary>Stores the document's current layout as the first page layout.</summary>
        Public Sub AddDefault()
            Add(LayoutStore.CopyOf(LayoutStore.Document.PageLayout), "Default Layout")
        End Sub

        Public Sub AddNew()
            AddBlank("Page Layout ")
        End Sub

        Public Sub MoveLayout(ByVal Key As String, ByVal Move As FENDEVEX_Move)
            MoveEntry(Key, Move)
        End Sub
    End Class

End Namespace

Namespace FENDEVEXSeriesLayouts

    Public Class FENDEVEXSeriesLayoutManager
        Inherits FENDEVEXLayoutListManager

        Public Sub New()
            MyBase.New(LayoutStore.Series, "SeriesLayout")
        End Sub

        Public Sub AddNew()
            AddBlank("Series Template ")
        End Sub

        Public Sub MoveTemplate(ByVal Key As String, ByVal Move As FENDEVEX_Move)
            MoveEntry(Key, Move)
        End Sub

        Public Function TemplateDefaultPage(ByVal Key As String) As Integer
            Return Entry(Key).DefaultPage
        End Function

        Public Sub SetTemplateDefaultPage(ByVal Key As String, ByVal Page As Integer)
            Entry(Key).DefaultPage = Page
        End Sub

        ''' <summary>The first Maximum page names of the template's map series.</summary>
        Public Function PartialTemplatePageNames(ByVal Key As String, ByVal Maximum As Integer) As Collection
            Return LayoutStore.PartialPageNames(Entry(Key).Layout, Maximum)
        End Function
    End Class

End Namespace
