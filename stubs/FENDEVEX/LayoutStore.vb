' Replacement for the maker's layout libraries (FENDEVEXPageLayouts, FENDEVEXSeriesLayouts,
' FENDEVEXBookLayouts): what the three layout managers share. The lists belong to the open document:
' they are emptied when it closes and kept in it through FENDEVEXLayoutsExtension.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

''' <summary>One entry of a list: a layout, book, section or section template.</summary>
Friend Class StoredLayout
    Public Key As String
    Public Name As String
    ''' <summary>The book of a section, the section of a template; empty otherwise.</summary>
    Public Parent As String = ""
    Public DefaultPage As Integer = 1
    Public Layout As IPageLayout
End Class

Friend Module LayoutStore
    Public ReadOnly Pages As New List(Of StoredLayout)
    Public ReadOnly Series As New List(Of StoredLayout)
    Public ReadOnly Books As New List(Of StoredLayout)
    Public ReadOnly Sections As New List(Of StoredLayout)
    Public ReadOnly Templates As New List(Of StoredLayout)

    Public Function AllLists() As List(Of StoredLayout)()
        Return New List(Of StoredLayout)() {Pages, Series, Books, Sections, Templates}
    End Function

    Public Sub Clear()
        For Each pList As List(Of StoredLayout) In AllLists()
            pList.Clear()
        Next
    End Sub

    Public Function Document() As IMxDocument
        Dim pApp As IApplication = New AppRef
        Return DirectCast(pApp.Document, IMxDocument)
    End Function

    Public Function CopyOf(ByVal pLayout As IPageLayout) As IPageLayout
        Dim pObjectCopy As IObjectCopy = New ObjectCopy
        Return DirectCast(pObjectCopy.Copy(pLayout), IPageLayout)
    End Function

    ''' <summary>The entry with this key; an unknown key throws.</summary>
    Public Function Find(ByVal pList As List(Of StoredLayout), ByVal sKey As String) As StoredLayout
        Dim pItem As StoredLayout = pList.Find(Function(s) s.Key = sKey)
        If pItem Is Nothing Then Throw New ArgumentException("No layout has the key " & sKey)
        Return pItem
    End Function

    ''' <summary>A new entry keyed prefix & n, n one more than the highest number the list holds.</summary>
    Public Function AddEntry(ByVal pList As List(Of StoredLayout), ByVal sPrefix As String, ByVal sName As String, ByVal pLayout As IPageLayout, Optional ByVal sParent As String = "") As StoredLayout
        Dim lNumber As Integer = 1
        For Each pItem As StoredLayout In pList
            lNumber = Math.Max(lNumber, CInt(pItem.Key.Substring(sPrefix.Length)) + 1)
        Next
        Dim pNew As New StoredLayout With {.Key = sPrefix & lNumber, .Name = If(sName, sPrefix & " " & lNumber), .Layout = pLayout, .Parent = sParent}
        Dim lAfter As Integer = pList.FindLastIndex(Function(s) sParent <> "" AndAlso s.Parent = sParent)
        If lAfter < 0 Then pList.Add(pNew) Else pList.Insert(lAfter + 1, pNew)
        Return pNew
    End Function

    Public Function Keys(ByVal pItems As IEnumerable(Of StoredLayout)) As Collection
        Dim pKeys As New Collection
        For Each pItem As StoredLayout In pItems
            pKeys.Add(pItem.Key)
        Next
        Return pKeys
    End Function

    ''' <summary>Moves an entry among the entries that share its parent: Up/Down one place, or to either end.</summary>
    Public Sub Move(ByVal pList As List(Of StoredLayout), ByVal sKey As String, ByVal lMove As Integer)
        Dim pItem As StoredLayout = Find(pList, sKey)
        Dim pSiblings As List(Of StoredLayout) = pList.FindAll(Function(s) s.Parent = pItem.Parent)
        Dim lIndex As Integer = pSiblings.IndexOf(pItem)
        Dim lTarget As Integer
        Select Case lMove
            Case FENDEVEXLayoutListManager.FENDEVEX_Move.FENDEVEX_Move_Up : lTarget = Math.Max(lIndex - 1, 0)
            Case FENDEVEXLayoutListManager.FENDEVEX_Move.FENDEVEX_Move_Down : lTarget = Math.Min(lIndex + 1, pSiblings.Count - 1)
            Case FENDEVEXLayoutListManager.FENDEVEX_Move.FENDEVEX_Move_Top : lTarget = 0
            Case Else : lTarget = pSiblings.Count - 1
        End Select
        If lTarget = lIndex Then Exit Sub
        Dim pOther As StoredLayout = pSiblings(lTarget)
        pList.Remove(pItem)
        Dim lAt As Integer = pList.IndexOf(pOther)
        pList.Insert(If(lTarget > lIndex, lAt + 1, lAt), pItem)
    End Sub

    ''' <summary>The page names of the layout's map series frame: its MapSeries role value, split at ";".
    ''' A layout with no map series frame is one page, so a template always has its default page 1.</summary>
    Public Function PageNames(ByVal pLayout As IPageLayout) As List(Of String)
        pLayout.Reset()
        Dim pElement As IElement = pLayout.Next
        Do Until pElement Is Nothing
            Dim sPages As Object = Roles.RoleValue(pElement, "MapSeries")
            If TypeOf pElement Is IMapFrame AndAlso sPages IsNot Nothing Then
                Return New List(Of String)(CStr(sPages).Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries))
            End If
            pElement = pLayout.Next
        Loop
        Return New List(Of String) From {"Page 1"}
    End Function

    Public Function PartialPageNames(ByVal pLayout As IPageLayout, ByVal lMax As Integer) As Collection
        Dim pNames As New Collection
        For Each sName As String In PageNames(pLayout).Take(lMax)
            pNames.Add(sName)
        Next
        Return pNames
    End Function
End Module

''' <summary>
''' Keeps the three lists in the map document: Save writes them into the document's stream, Load reads
''' them back, and closing the document empties them.
''' </summary>
<System.Runtime.InteropServices.ProgId("FENDEVEXLayouts.Extension")> _
Public Class FENDEVEXLayoutsExtension
    Implements IExtension, IPersistVariant

    Private WithEvents m_docEvents As IDocumentEvents_Event

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "FENDEVEXLayouts"
        End Get
    End Property

    Public ReadOnly Property ID() As UID Implements IExtension.ID
        Get
            Return New UID With {.Value = "FENDEVEXLayouts.Extension"}
        End Get
    End Property

    Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        m_docEvents = DirectCast(DirectCast(initializationData, IApplication).Document, IDocumentEvents_Event)
    End Sub

    Public Sub Shutdown() Implements IExtension.Shutdown
        m_docEvents = Nothing
    End Sub

    Private Sub OnCloseDocument() Handles m_docEvents.CloseDocument
        LayoutStore.Clear()
    End Sub

    ''' <summary>A template keeps only the active layout (the document's own), so nothing is written to it.</summary>
    Public Sub Save(ByVal Stream As IVariantStream) Implements IPersistVariant.Save
        Dim pApp As IApplication = New AppRef
        If pApp.Document.Type = esriDocumentType.esriDocumentTypeTemplate Then Exit Sub
        Stream.Write(1)
        For Each pList As List(Of StoredLayout) In LayoutStore.AllLists()
            Stream.Write(pList.Count)
            For Each pItem As StoredLayout In pList
                Stream.Write(pItem.Key)
                Stream.Write(pItem.Name)
                Stream.Write(pItem.Parent)
                Stream.Write(pItem.DefaultPage)
                Stream.Write(pItem.Layout)
            Next
        Next
    End Sub

    Public Sub Load(ByVal Stream As IVariantStream) Implements IPersistVariant.Load
        LayoutStore.Clear()
        Dim pApp As IApplication = New AppRef
        If pApp.Document.Type = esriDocumentType.esriDocumentTypeTemplate Then Exit Sub
        Stream.Read()
        For Each pList As List(Of StoredLayout) In LayoutStore.AllLists()
            Dim lCount As Integer = CInt(Stream.Read())
            For i As Integer = 1 To lCount
                pList.Add(New StoredLayout With {.Key = CStr(Stream.Read()), .Name = CStr(Stream.Read()), .Parent = CStr(Stream.Read()), .DefaultPage = CInt(Stream.Read()), .Layout = DirectCast(Stream.Read(), IPageLayout)})
            Next
        Next
    End Sub
End Class
