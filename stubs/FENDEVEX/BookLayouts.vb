' Replacement for the maker's FENDEVEXBookLayouts library: map books made of sections, each holding
' section templates, with only the members the Layouts window calls.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Carto

Namespace FENDEVEXBookLayouts

    Public Class FENDEVEXBookLayoutManager
        Public Enum FENDEVEX_Move
            FENDEVEX_Move_Up = 0
            FENDEVEX_Move_Down = 1
            FENDEVEX_Move_Top = 2
            FENDEVEX_Move_Bottom = 3
        End Enum

        Private Shared Function Template(ByVal Key As String) As StoredLayout
            Return LayoutStore.Find(LayoutStore.Templates, Key)
        End Function

        Private Shared Function Children(ByVal pList As List(Of StoredLayout), ByVal ParentKey As String) As List(Of StoredLayout)
            Return pList.FindAll(Function(s) s.Parent = ParentKey)
        End Function

        ' Books
        Public ReadOnly Property BookCount() As Integer
            Get
                Return LayoutStore.Books.Count
            End Get
        End Property

        Public ReadOnly Property BookKeys() As Collection
            Get
                Return LayoutStore.Keys(LayoutStore.Books)
            End Get
        End Property

        Public ReadOnly Property BookName(ByVal Key As String) As String
            Get
                Return LayoutStore.Find(LayoutStore.Books, Key).Name
            End Get
        End Property

        Public Sub AddNewBook()
            Dim pItem As StoredLayout = LayoutStore.AddEntry(LayoutStore.Books, "Book", Nothing, Nothing)
            pItem.Name = "Book " & pItem.Key.Substring(4)
        End Sub

        Public Sub RenameBook(ByVal Key As String, ByVal Name As String)
            LayoutStore.Find(LayoutStore.Books, Key).Name = Name
        End Sub

        Public Sub MoveBook(ByVal Key As String, ByVal Move As FENDEVEX_Move)
            LayoutStore.Move(LayoutStore.Books, Key, Move)
        End Sub

        ''' <summary>Removes the book with its sections and their templates.</summary>
        Public Sub RemoveBook(ByVal Key As String)
            For Each pSection As StoredLayout In Children(LayoutStore.Sections, Key)
                RemoveSection(pSection.Key)
            Next
            LayoutStore.Books.Remove(LayoutStore.Find(LayoutStore.Books, Key))
        End Sub

        ' Sections
        Public ReadOnly Property SectionKeys(ByVal BookKey As String) As Collection
            Get
                Return LayoutStore.Keys(Children(LayoutStore.Sections, BookKey))
            End Get
        End Property

        Public ReadOnly Property SectionName(ByVal Key As String) As String
            Get
                Return LayoutStore.Find(LayoutStore.Sections, Key).Name
            End Get
        End Property

        Public ReadOnly Property ParentBookKey(ByVal SectionKey As String) As String
            Get
                Dim pSection As StoredLayout = LayoutStore.Sections.Find(Function(s) s.Key = SectionKey)
                If pSection Is Nothing Then Return ""
                Return pSection.Parent
            End Get
        End Property

        Public Sub AddNewSection(ByVal BookKey As String)
            Dim pItem As StoredLayout = LayoutStore.AddEntry(LayoutStore.Sections, "Section", Nothing, Nothing, BookKey)
            pItem.Name = "Section " & pItem.Key.Substring(7)
        End Sub

        Public Sub RenameSection(ByVal Key As String, ByVal Name As String)
            LayoutStore.Find(LayoutStore.Sections, Key).Name = Name
        End Sub

        Public Sub MoveSection(ByVal Key As String, ByVal Move As FENDEVEX_Move)
            LayoutStore.Move(LayoutStore.Sections, Key, Move)
        End Sub

        ''' <summary>Removes the section with its templates.</summary>
        Public Sub RemoveSection(ByVal Key As String)
            LayoutStore.Templates.RemoveAll(Function(s) s.Parent = Key)
            LayoutStore.Sections.Remove(LayoutStore.Find(LayoutStore.Sections, Key))
        End Sub

        ''' <summary>"templateKey$page" for each page of each of the section's templates, in order.</summary>
        Public Function SectionPageTemplateKeys(ByVal SectionKey As String) As Collection
            Dim pKeys As New Collection
            For Each pTemplate As StoredLayout In Children(LayoutStore.Templates, SectionKey)
                For lPage As Integer = 1 To LayoutStore.PageNames(pTemplate.Layout).Count
                    pKeys.Add(pTemplate.Key & "$" & lPage)
                Next
            Next
            Return pKeys
        End Function

        ''' <summary>1 plus the pages of the book's sections that come before this one.</summary>
        Public Function SectionStartingPageNumber(ByVal SectionKey As String) As Integer
            Dim lStart As Integer = 1
            For Each pSection As StoredLayout In Children(LayoutStore.Sections, ParentBookKey(SectionKey))
                If pSection.Key = SectionKey Then Exit For
                lStart += SectionPageTemplateKeys(pSection.Key).Count
            Next
            Return lStart
        End Function

        ' Section templates
        Public ReadOnly Property TemplateKeys(ByVal SectionKey As String) As Collection
            Get
                Return LayoutStore.Keys(Children(LayoutStore.Templates, SectionKey))
            End Get
        End Property

        Public ReadOnly Property TemplateCount(ByVal SectionKey As String) As Integer
            Get
                Return Children(LayoutStore.Templates, SectionKey).Count
            End Get
        End Property

        ''' <summary>Every template of every book, books, sections and templates in their order.</summary>
        Public ReadOnly Property AllTemplateKeys() As Collection
            Get
                Dim pAll As New List(Of StoredLayout)
                For Each pBook As StoredLayout In LayoutStore.Books
                    For Each pSection As StoredLayout In Children(LayoutStore.Sections, pBook.Key)
                        pAll.AddRange(Children(LayoutStore.Templates, pSection.Key))
                    Next
                Next
                Return LayoutStore.Keys(pAll)
            End Get
        End Property

        Public ReadOnly Property AllTemplateCount() As Integer
            Get
                Return LayoutStore.Templates.Count
            End Get
        End Property

        Public ReadOnly Property TemplateName(ByVal Key As String) As String
            Get
                Return Template(Key).Name
            End Get
        End Property

        Public ReadOnly Property ParentSectionKey(ByVal TemplateKey As String) As String
            Get
                Dim pTemplate As StoredLayout = LayoutStore.Templates.Find(Function(s) s.Key = TemplateKey)
                If pTemplate Is Nothing Then Return ""
                Return pTemplate.Parent
            End Get
        End Property

        Public Sub AddNewTemplate(ByVal SectionKey As String)
            Dim pItem As StoredLayout = LayoutStore.AddEntry(LayoutStore.Templates, "SectionTemplate", Nothing, New PageLayout, SectionKey)
            pItem.Name = "Template " & pItem.Key.Substring(15)
        End Sub

        Public Sub AddTemplate(ByVal SectionKey As String, ByVal Layout As IPageLayout, ByVal Name As String)
            LayoutStore.AddEntry(LayoutStore.Templates, "SectionTemplate", Name, Layout, SectionKey)
        End Sub

        Public Sub RenameTemplate(ByVal Key As String, ByVal Name As String)
            Template(Key).Name = Name
        End Sub

        Public Sub MoveTemplate(ByVal Key As String, ByVal Move As FENDEVEX_Move)
            LayoutStore.Move(LayoutStore.Templates, Key, Move)
        End Sub

        Public Sub RemoveTemplate(ByVal Key As String)
            LayoutStore.Templates.Remove(Template(Key))
        End Sub

        Public Sub ActivateTemplate(ByVal Key As String)
            LayoutStore.Document.PageLayout = LayoutStore.CopyOf(Template(Key).Layout)
        End Sub

        Public Sub UpdateTemplate(ByVal Key As String)
            Template(Key).Layout = LayoutStore.CopyOf(LayoutStore.Document.PageLayout)
        End Sub

        Public Function CopyTemplate(ByVal Key As String) As IPageLayout
            Return LayoutStore.CopyOf(Template(Key).Layout)
        End Function

        Public Function TemplateDefaultPage(ByVal Key As String) As Integer
            Return Template(Key).DefaultPage
        End Function

        Public Sub SetTemplateDefaultPage(ByVal Key As String, ByVal Page As Integer)
            Template(Key).DefaultPage = Page
        End Sub

        Public Function PartialTemplatePageNames(ByVal Key As String, ByVal Maximum As Integer) As Collection
            Return LayoutStore.PartialPageNames(Template(Key).Layout, Maximum)
        End Function
    End Class

End Namespace
