Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports DormeNia.MLCTOCLevels

Partial Public Class TOCWindow
  Inherits System.Windows.Forms.UserControl
  Implements ESRI.ArcGIS.Framework.IDockableWindowDef

#Region "Custom Layouts Variables"
  ''' <summary>
  ''' Declared WithEvents so any method with a Handles clause for this menu item's events is wired
  ''' up whenever the field is assigned.
  ''' </summary>
  Public WithEvents mnuActivateTemplate As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
