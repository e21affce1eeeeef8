Imports System.Runtime.InteropServices

''' <summary>
''' Designer class of the dockable window add-in. It contains user interfaces that
''' make up the dockable window.
''' </summary>
Partial Public Class TOCWindow
    Inherits System.Windows.Forms.UserControl
    Implements ESRI.ArcGIS.Framework.IDockableWindowDef

End Class
