' Host stand-in: the application (IApplication, IDockableWindowManager). At start it creates the
' document, starts each extension it finds in the add-in assemblies, creates their dockable windows and
' commands, and opens a new document; New, Open and Save follow the host's order of events.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses

Public Class ArcMapApplication
    Implements IApplication, IDockableWindowManager

    ''' <summary>The assemblies searched for extensions, dockable windows, commands and toolbars.</summary>
    Public Shared ReadOnly AddInAssemblies As String() = {"ArcObjects", "FENDEVEX", "DormeNia"}

    Public ReadOnly Property MainForm As MainForm
    Public ReadOnly Property MxDocument As MxDocumentClass
    Public ReadOnly Property Extensions As New List(Of IExtension)
    Public ReadOnly Property DockableWindows As New List(Of DockableWindow)
    Public ReadOnly Property Commands As New List(Of BaseCommand)
    Public ReadOnly Property Toolbars As New List(Of CommandBar)

    Public Sub New()
        MxDocument = New MxDocumentClass(Me)
        MainForm = New MainForm(Me)
        AppRef.Current = Me
    End Sub

    ''' <summary>The add-in classes of a kind, in the order of the assemblies and their types.</summary>
    Private Shared Function AddInTypes(ByVal pKind As Type) As IEnumerable(Of Type)
        Return AddInAssemblies.SelectMany(Function(a) Assembly.Load(a).GetExportedTypes()).Where(Function(t) pKind.IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso Not t.IsInterface)
    End Function

    ''' <summary>The ProgID a class is registered under, or its full name.</summary>
    Public Shared Function ProgID(ByVal pType As Type) As String
        Dim pAttr As ProgIdAttribute = pType.GetCustomAttribute(Of ProgIdAttribute)()
        Return If(pAttr Is Nothing, pType.FullName, pAttr.Value)
    End Function

    Public Sub Startup()
        For Each pType As Type In AddInTypes(GetType(IExtension))
            Dim pExtension As IExtension = DirectCast(Activator.CreateInstance(pType), IExtension)
            Extensions.Add(pExtension)
            pExtension.Startup(Me)
        Next
        For Each pType As Type In AddInTypes(GetType(IDockableWindowDef))
            Dim pDef As IDockableWindowDef = DirectCast(Activator.CreateInstance(pType), IDockableWindowDef)
            pDef.OnCreate(Me)
            ' Taking the window's handle, as the host does to dock it, loads the control, so it hears the first NewDocument.
            Dim hWnd As Integer = pDef.ChildHWND
            DockableWindows.Add(New DockableWindow(pType.GUID, pDef, MainForm))
        Next
        For Each pType As Type In AddInTypes(GetType(BaseToolbar))
            Toolbars.Add(New CommandBar(ProgID(pType), DirectCast(Activator.CreateInstance(pType), BaseToolbar), Me))
        Next
        For Each pType As Type In AddInTypes(GetType(BaseCommand))
            Dim pCommand As BaseCommand = DirectCast(Activator.CreateInstance(pType), BaseCommand)
            pCommand.OnCreate(Me)
            Commands.Add(pCommand)
        Next
        MainForm.AddCommands()
        NewDocument()
    End Sub

    Public Sub Shutdown()
        For Each pExtension As IExtension In Extensions
            pExtension.Shutdown()
        Next
    End Sub

    Public Sub NewDocument()
        MxDocument.RaiseCloseDocument()
        MxDocument.Reset(New PageLayout, esriDocumentType.esriDocumentTypeDocument, "")
        MxDocument.RaiseNewDocument()
    End Sub

    ''' <summary>Reads the document, hands each extension its stream, then raises OpenDocument.</summary>
    Public Sub OpenDocument(ByVal sPath As String)
        Dim pFile As DocumentFile = DocumentFile.Read(sPath)
        MxDocument.RaiseCloseDocument()
        MxDocument.Reset(pFile.PageLayout, pFile.DocumentType, sPath)
        For Each pExtension As IExtension In Extensions
            Dim pStream As VariantStream = Nothing
            If TypeOf pExtension Is IPersistVariant AndAlso pFile.Streams.TryGetValue(ProgID(pExtension.GetType), pStream) Then
                DirectCast(pExtension, IPersistVariant).Load(pStream)
            End If
        Next
        MxDocument.RaiseOpenDocument()
    End Sub

    ''' <summary>Writes the document with each extension's stream; a .mxt is saved as a template.</summary>
    Public Sub SaveDocument(ByVal sPath As String)
        Dim eType As esriDocumentType = If(sPath.EndsWith(".mxt", StringComparison.OrdinalIgnoreCase), esriDocumentType.esriDocumentTypeTemplate, esriDocumentType.esriDocumentTypeDocument)
        MxDocument.Reset(MxDocument.PageLayout, eType, sPath)
        Dim pFile As New DocumentFile With {.PageLayout = MxDocument.PageLayout, .DocumentType = eType}
        For Each pExtension As IExtension In Extensions.Where(Function(e) TypeOf e Is IPersistVariant)
            Dim pStream As New VariantStream
            DirectCast(pExtension, IPersistVariant).Save(pStream)
            pFile.Streams(ProgID(pExtension.GetType)) = pStream
        Next
        pFile.Write(sPath)
    End Sub

    Public ReadOnly Property Document() As IDocument Implements IApplication.Document
        Get
            Return MxDocument
        End Get
    End Property

    Public ReadOnly Property StatusBar() As IStatusBar Implements IApplication.StatusBar
        Get
            Return MainForm
        End Get
    End Property

    Public ReadOnly Property hWnd() As Integer Implements IApplication.hWnd
        Get
            Return MainForm.Handle.ToInt32
        End Get
    End Property

    Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements IApplication.FindExtensionByCLSID
        Return Extensions.FirstOrDefault(Function(e) String.Equals(ProgID(e.GetType), CStr(extensionCLSID.Value), StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>The dockable window whose class GUID the UID holds, with or without braces.</summary>
    Public Function GetDockableWindow(ByVal guid As UID) As IDockableWindow Implements IDockableWindowManager.GetDockableWindow
        Return DockableWindows.FirstOrDefault(Function(w) w.ID = New Guid(CStr(guid.Value)))
    End Function
End Class
