' Stand-in for the host's Framework library (ESRI.ArcGIS.Framework): the application, document, command
' bars, dockable windows, status bar, mouse cursor and property sheet as DormeNia, the FENDEVEX
' replacement and the host stand-in call them. The host stand-in implements the application side.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework

    Public Enum esriDocumentType
        esriDocumentTypeDocument = 0
        esriDocumentTypeTemplate = 1
    End Enum

    Public Enum esriDockFlags
        esriDockShow = 0
    End Enum

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
    End Interface

    Public Interface ICommandItem
        Sub Execute()
    End Interface

    Public Interface ICommandBar
        Function IsVisible() As Boolean
        Sub Dock(ByVal dockFlags As esriDockFlags, Optional ByVal referenceBar As Object = Nothing)
    End Interface

    Public Interface ICommandBars
        Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem
    End Interface

    Public Interface IDocument
        ReadOnly Property Type() As esriDocumentType
        ReadOnly Property CommandBars() As ICommandBars
    End Interface

    Public Interface IApplication
        ReadOnly Property Document() As IDocument
        ReadOnly Property StatusBar() As IStatusBar
        ReadOnly Property hWnd() As Integer
        Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension
    End Interface

    ''' <summary>The running application: the host sets Current, and each New AppRef answers for it.</summary>
    Public Class AppRef
        Implements IApplication
        ''' <summary>
        ''' The real AppRef reaches the running application by itself. Here every member forwards to
        ''' Current, so each call fails until the host has set it.
        ''' </summary>
        Public Shared Property Current As IApplication

        Public ReadOnly Property Document() As IDocument Implements IApplication.Document
            Get
                Return Current.Document
            End Get
        End Property

        Public ReadOnly Property StatusBar() As IStatusBar Implements IApplication.StatusBar
            Get
                Return Current.StatusBar
            End Get
        End Property

        Public ReadOnly Property hWnd() As Integer Implements IApplication.hWnd
            Get
                Return Current.hWnd
            End Get
        End Property

        Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements IApplication.FindExtensionByCLSID
            Return Current.FindExtensionByCLSID(extensionCLSID)
        End Function
    End Class

    Public Interface IDockableWindowDef
        ReadOnly Property Caption() As String
        ReadOnly Property ChildHWND() As Integer
        ReadOnly Property Name() As String
        ReadOnly Property UserData() As Object
        Sub OnCreate(ByVal hook As Object)
        Sub OnDestroy()
    End Interface

    Public Interface IDockableWindow
        Function IsVisible() As Boolean
        Sub Show(ByVal Show As Boolean)
    End Interface

    Public Interface IDockableWindowManager
        Function GetDockableWindow(ByVal guid As UID) As IDockableWindow
    End Interface

    Public Interface IMouseCursor
        Sub SetCursor(ByVal cursorID As Object)
    End Interface

    ''' <summary>Cursor 2 is the wait cursor; it lasts until the next message loop turn, as in the host.</summary>
    Public Class MouseCursor
        Implements IMouseCursor
        ''' <summary>
        ''' Only ID 2 gives the wait cursor here, and any other number gives the default arrow. A
        ''' value that cannot convert to Integer throws.
        ''' </summary>
        Public Sub SetCursor(ByVal cursorID As Object) Implements IMouseCursor.SetCursor
            System.Windows.Forms.Cursor.Current = If(CInt(cursorID) = 2, System.Windows.Forms.Cursors.WaitCursor, System.Windows.Forms.Cursors.Default)
        End Sub
    End Class

    Public Class MouseCursorClass
        Inherits MouseCursor
    End Class

    Public Interface IComPropertySheet
        Property Title() As String
        Property HideHelpButton() As Boolean
        Sub ClearCategoryIDs()
        Sub AddCategoryID(ByVal CategoryID As UID)
        Sub AddPage(ByVal page As Object)
        Function CanEdit(ByVal objects As ISet) As Boolean
        Function EditProperties(ByVal objects As ISet, ByVal parentWindow As Integer) As Boolean
    End Interface

    ''' <summary>
    ''' A modal dialog titled Title with one tab a page (named after the page's class) and OK/Cancel;
    ''' EditProperties answers True on OK. It can edit when it holds pages and objects.
    ''' </summary>
    Public Class ComPropertySheet
        Implements IComPropertySheet
        Private ReadOnly m_pages As New List(Of Object)
        Public Property Title() As String = "" Implements IComPropertySheet.Title
        Public Property HideHelpButton() As Boolean Implements IComPropertySheet.HideHelpButton

        Public Sub ClearCategoryIDs() Implements IComPropertySheet.ClearCategoryIDs
            m_pages.Clear()
        End Sub

        ''' <summary>
        ''' The category is ignored in this stub, so no pages come from it. The real sheet adds the
        ''' pages registered in that category.
        ''' </summary>
        Public Sub AddCategoryID(ByVal CategoryID As UID) Implements IComPropertySheet.AddCategoryID
        End Sub

        Public Sub AddPage(ByVal page As Object) Implements IComPropertySheet.AddPage
            m_pages.Add(page)
        End Sub

        ''' <summary>
        ''' This only counts pages and objects here. The real sheet asks each page whether it
        ''' applies to the objects.
        ''' </summary>
        Public Function CanEdit(ByVal objects As ISet) As Boolean Implements IComPropertySheet.CanEdit
            Return m_pages.Count > 0 AndAlso objects.Count > 0
        End Function

        ''' <summary>
        ''' Each tab shows only the page's class name, not the page itself. parentWindow and
        ''' HideHelpButton are ignored, and OK applies nothing to the objects.
        ''' </summary>
        Public Function EditProperties(ByVal objects As ISet, ByVal parentWindow As Integer) As Boolean Implements IComPropertySheet.EditProperties
            Using pForm As New System.Windows.Forms.Form With {.Text = Title, .Width = 360, .Height = 260}
                Dim pTabs As New System.Windows.Forms.TabControl With {.Dock = System.Windows.Forms.DockStyle.Fill}
                For Each pPage As Object In m_pages
                    pTabs.TabPages.Add(pPage.GetType.Name, pPage.GetType.Name)
                Next
                Dim pButtons As New System.Windows.Forms.FlowLayoutPanel With {.Dock = System.Windows.Forms.DockStyle.Bottom, .Height = 34, .FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft}
                Dim pCancel As New System.Windows.Forms.Button With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel}
                Dim pOK As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK}
                pButtons.Controls.AddRange(New System.Windows.Forms.Control() {pCancel, pOK})
                pForm.Controls.Add(pTabs)
                pForm.Controls.Add(pButtons)
                pForm.AcceptButton = pOK
                pForm.CancelButton = pCancel
                Return pForm.ShowDialog() = System.Windows.Forms.DialogResult.OK
            End Using
        End Function
    End Class

End Namespace
