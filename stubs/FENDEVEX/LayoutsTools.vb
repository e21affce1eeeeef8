' Replacement for the maker's layouts tools (FENDEVEXLayoutsCmds, FENDEVEXLayoutsTB) that the Layouts
' window finds on the host's command bars by ProgID. RefreshLayout refreshes the active view; PreviewPages
' and EditSectionProperties say in the status bar what they would act on: the Layouts window's current
' node, read through its automation class. The toolbar holds the three commands.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

Namespace FENDEVEXLayoutsCmds

    ''' <summary>What the three commands share: the application they were created with.</summary>
    Public MustInherit Class LayoutsCommand
        Inherits BaseCommand
        Protected m_application As IApplication

        Public Overrides Sub OnCreate(ByVal hook As Object)
            m_application = hook
        End Sub

        ''' <summary>Puts "caption: name (type)" of the Layouts window's current node in the status bar.</summary>
        Protected Sub ShowCurrentNode()
            Dim pManager As Object = CreateObject("DormeNia.DormeNiaManager")
            m_application.StatusBar.Message(0) = m_caption & ": " & pManager.CurrentName & " (" & pManager.CurrentType & ")"
        End Sub
    End Class

    <ProgId("FENDEVEXLayoutsCmds.RefreshLayout")>
    Public Class RefreshLayout
        Inherits LayoutsCommand

        Public Sub New()
            m_caption = "Refresh Layout"
            m_toolTip = "Refresh Layout"
        End Sub

        Public Overrides Sub OnClick()
            DirectCast(m_application.Document, IMxDocument).ActiveView.Refresh()
        End Sub
    End Class

    <ProgId("FENDEVEXLayoutsCmds.PreviewPages")>
    Public Class PreviewPages
        Inherits LayoutsCommand

        Public Sub New()
            m_caption = "Preview Pages"
            m_toolTip = "Preview Pages..."
        End Sub

        Public Overrides Sub OnClick()
            ShowCurrentNode()
        End Sub
    End Class

    <ProgId("FENDEVEXLayoutsCmds.EditSectionProperties")>
    Public Class EditSectionProperties
        Inherits LayoutsCommand

        Public Sub New()
            m_caption = "Section Properties"
            m_toolTip = "Section Properties..."
        End Sub

        Public Overrides Sub OnClick()
            ShowCurrentNode()
        End Sub
    End Class

End Namespace

Namespace FENDEVEXLayoutsTB

    <ProgId("FENDEVEXLayoutsTB.FENDEVEXLayoutsToolbar")>
    Public Class FENDEVEXLayoutsToolbar
        Inherits BaseToolbar

        Public Sub New()
            m_caption = "Layouts Tools"
            AddItem("FENDEVEXLayoutsCmds.RefreshLayout")
            AddItem("FENDEVEXLayoutsCmds.PreviewPages")
            AddItem("FENDEVEXLayoutsCmds.EditSectionProperties")
        End Sub
    End Class

End Namespace
