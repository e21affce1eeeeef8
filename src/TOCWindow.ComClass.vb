Option Strict On
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.Carto

''' <summary>
''' Class, interface and event GUIDs identify the COM class (on TOCWindow in TOCWindow.vb);
''' changing them breaks existing registrations.
''' </summary>
Partial Public Class TOCWindow
    Implements IDockableWindowDef

End Class
