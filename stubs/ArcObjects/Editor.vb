' Stand-in for the host's Editor library (ESRI.ArcGIS.Editor): the editor extension and its edit state.
Namespace ESRI.ArcGIS.Editor

    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
    End Enum

    Public Interface IEditor
        ReadOnly Property EditState() As esriEditState
        Sub StartEditing()
        Sub StopEditing(ByVal saveChanges As Boolean)
    End Interface

    ''' <summary>The editor extension; the host finds it by its ProgID.</summary>
    <System.Runtime.InteropServices.ProgId("esriEditor.Editor")> _
    Public Class Editor
        Implements IEditor, ESRI.ArcGIS.esriSystem.IExtension
        Private m_state As esriEditState = esriEditState.esriStateNotEditing

        Public ReadOnly Property EditState() As esriEditState Implements IEditor.EditState
            Get
                Return m_state
            End Get
        End Property

        Public Sub StartEditing() Implements IEditor.StartEditing
            m_state = esriEditState.esriStateEditing
        End Sub

        ''' <summary>
        ''' saveChanges is ignored in this stub, which only resets the state. The real editor saves
        ''' or discards the session's edits.
        ''' </summary>
        Public Sub StopEditing(ByVal saveChanges As Boolean) Implements IEditor.StopEditing
            m_state = esriEditState.esriStateNotEditing
        End Sub

        Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
            Get
                Return "Editor"
            End Get
        End Property

        Public ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.esriSystem.IExtension.ID
            Get
                Return New ESRI.ArcGIS.esriSystem.UID With {.Value = "esriEditor.Editor"}
            End Get
        End Property

        Public Sub Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup
        End Sub

        Public Sub Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown
        End Sub
    End Class

End Namespace
