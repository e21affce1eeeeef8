Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports DormeNia.MLCTOCLevels

<ComClass("F5B05993-4898-461E-BD8C-DC3A3B13E47C", "2B928374-2ED8-4843-8980-8BD02CCE0ACD", "C0917A74-02D3-4F17-BC2D-2887027FE28D"), _
 Guid("F5B05993-4898-461E-BD8C-DC3A3B13E47C"), _
 ClassInterface(ClassInterfaceType.None), _
 ProgId("DormeNia.TOCWindow")> _
Partial Public Class TOCWindow
  Inherits System.Windows.Forms.UserControl
  Implements ESRI.ArcGIS.Framework.IDockableWindowDef

#Region "Custom Layouts Variables"
  Public WithEvents mnuActivateTemplate As System.Windows.Forms.ToolStripMenuItem
#End Region

End Class
