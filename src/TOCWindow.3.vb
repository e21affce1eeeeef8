Option Strict On
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.Carto

''' <summary>
''' Class, interface and event GUIDs identify the COM class; changing them breaks existing
''' registrations.
''' </summary>
<Microsoft.VisualBasic.ComClass("F5B05993-4898-461E-BD8C-DC3A3B13E47C", "2B928374-2ED8-4843-8980-8BD02CCE0ACD", "C0917A74-02D3-4F17-BC2D-2887027FE28D"), _
   System.Runtime.InteropServices.ProgId("DormeNia.TOCWindow")> _
Public Class TOCWindow
    Implements IDockableWindowDef

End Class
