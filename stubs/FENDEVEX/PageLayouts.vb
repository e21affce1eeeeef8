' Replacement for the maker's FENDEVEXPageLayouts and FENDEVEXSeriesLayouts libraries: the page layout
' and map series layout lists, with only the members the Layouts window calls.
Imports ESRI.ArcGIS.Carto

Namespace FENDEVEXPageLayouts

    Public Class FENDEVEXPageLayoutManager
        Public Enum FENDEVEX_Move
            FENDEVEX_Move_Up = 0
            FENDEVEX_Move_Down = 1
            FENDEVEX_Move_Top = 2
            FENDEVEX_Move_Bottom = 3
        End Enum

        Public ReadOnly Property Count() As Integer
            Get
                Return LayoutStore.Pages.Count
            End Get
        End Property

        Public ReadOnly Property Keys() As Collection
            Get
                Return LayoutStore.Keys(LayoutStore.Pages)
            End Get
        End Property

        Public ReadOnly Property Name(ByVal Key As String) As String
            Get
                Return LayoutStore.Find(LayoutStore.Pages, Key).Name
            End Get
        End Property

        ''' <summary>Stores the document's current layout as the first page layout.</summary>
        Public Sub AddDefault()
            LayoutStore.AddEntry(LayoutStore.Pages, "PageLayout", "Default Layout", LayoutStore.CopyOf(LayoutStore.Document.PageLayout))
        End Sub

        Public Sub AddNew()
            Dim pItem As StoredLayout = LayoutStore.AddEntry(LayoutStore.Pages, "PageLayout", Nothing, New PageLayout)
            pItem.Name = "Page Layout " & pItem.Key.Substring(10)
        End Sub

        Public Sub Add(ByVal Layout As IPageLayout, ByVal Name As String)
            LayoutStore.AddEntry(LayoutStore.Pages, "PageLayout", Name, Layout)
        End Sub

        ''' <summary>Puts a copy of the stored layout into the document.</summary>
        Public Sub Activate(ByVal Key As String)
            LayoutStore.Document.PageLayout = LayoutStore.CopyOf(LayoutStore.Find(LayoutStore.Pages, Key).Layout)
        End Sub

        ''' <summary>Stores a copy of the document's layout under the key.</summary>
        Public Sub Update(ByVal Key As String)
            LayoutStore.Find(LayoutStore.Pages, Key).Layout = LayoutStore.CopyOf(LayoutStore.Document.PageLayout)
        End Sub

        Public Function Copy(ByVal Key As String) As IPageLayout
            Return LayoutStore.CopyOf(LayoutStore.Find(LayoutStore.Pages, Key).Layout)
        End Function

        Public Sub Remove(ByVal Key As String)
            LayoutStore.Pages.Remove(LayoutStore.Find(LayoutStore.Pages, Key))
        End Sub

        Public Sub Rename(ByVal Key As String, ByVal Name As String)
            LayoutStore.Find(LayoutStore.Pages, Key).Name = Name
        End Sub

        Public Sub MoveLayout(ByVal Key As String, ByVal Move As FENDEVEX_Move)
            LayoutStore.Move(LayoutStore.Pages, Key, Move)
        End Sub
    End Class

End Namespace

Namespace FENDEVEXSeriesLayouts

    Public Class FENDEVEXSeriesLayoutManager
        Public Enum FENDEVEX_Move
            FENDEVEX_Move_Up = 0
            FENDEVEX_Move_Down = 1
            FENDEVEX_Move_Top = 2
            FENDEVEX_Move_Bottom = 3
        End Enum

        Public ReadOnly Property Count() As Integer
            Get
                Return LayoutStore.Series.Count
            End Get
        End Property

        Public ReadOnly Property Keys() As Collection
            Get
                Return LayoutStore.Keys(LayoutStore.Series)
            End Get
        End Property

        Public ReadOnly Property Name(ByVal Key As String) As String
            Get
                Return LayoutStore.Find(LayoutStore.Series, Key).Name
            End Get
        End Property

        Public Sub AddNew()
            Dim pItem As StoredLayout = LayoutStore.AddEntry(LayoutStore.Series, "SeriesLayout", Nothing, New PageLayout)
            pItem.Name = "Series Template " & pItem.Key.Substring(12)
        End Sub

        Public Sub Add(ByVal Layout As IPageLayout, ByVal Name As String)
            LayoutStore.AddEntry(LayoutStore.Series, "SeriesLayout", Name, Layout)
        End Sub

        Public Sub Activate(ByVal Key As String)
            LayoutStore.Document.PageLayout = LayoutStore.CopyOf(LayoutStore.Find(LayoutStore.Series, Key).Layout)
        End Sub

        Public Sub Update(ByVal Key As String)
            LayoutStore.Find(LayoutStore.Series, Key).Layout = LayoutStore.CopyOf(LayoutStore.Document.PageLayout)
        End Sub

        Public Function Copy(ByVal Key As String) As IPageLayout
            Return LayoutStore.CopyOf(LayoutStore.Find(LayoutStore.Series, Key).Layout)
        End Function

        Public Sub Remove(ByVal Key As String)
            LayoutStore.Series.Remove(LayoutStore.Find(LayoutStore.Series, Key))
        End Sub

        Public Sub Rename(ByVal Key As String, ByVal Name As String)
            LayoutStore.Find(LayoutStore.Series, Key).Name = Name
        End Sub

        Public Sub MoveTemplate(ByVal Key As String, ByVal Move As FENDEVEX_Move)
            LayoutStore.Move(LayoutStore.Series, Key, Move)
        End Sub

        Public Function TemplateDefaultPage(ByVal Key As String) As Integer
            Return LayoutStore.Find(LayoutStore.Series, Key).DefaultPage
        End Function

        Public Sub SetTemplateDefaultPage(ByVal Key As String, ByVal Page As Integer)
            LayoutStore.Find(LayoutStore.Series, Key).DefaultPage = Page
        End Sub

        ''' <summary>The first Maximum page names of the template's map series.</summary>
        Public Function PartialTemplatePageNames(ByVal Key As String, ByVal Maximum As Integer) As Collection
            Return LayoutStore.PartialPageNames(LayoutStore.Find(LayoutStore.Series, Key).Layout, Maximum)
        End Function
    End Class

End Namespace
