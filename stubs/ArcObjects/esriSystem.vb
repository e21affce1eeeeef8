' Stand-in for the host's esriSystem library (ESRI.ArcGIS.esriSystem): only the members that DormeNia,
' the FENDEVEX replacement and the host stand-in call. Written from those callers.
Imports System.Collections.Generic

Namespace ESRI.ArcGIS.esriSystem

    Public Interface IUID
        Property Value() As Object
    End Interface

    ''' <summary>A class or extension identifier; Value holds a ProgID or a GUID string.</summary>
    Public Class UID
        Implements IUID
        Private m_value As Object
        Public Property Value() As Object Implements IUID.Value
            Get
                Return m_value
            End Get
            Set(ByVal value As Object)
                m_value = value
            End Set
        End Property
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Interface IExtension
        ReadOnly Property Name() As String
        ReadOnly Property ID() As UID
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface

    Public Interface IVariantStream
        Function Read() As Object
        Sub Write(ByVal value As Object)
    End Interface

    Public Interface IPersistVariant
        Sub Load(ByVal Stream As IVariantStream)
        Sub Save(ByVal Stream As IVariantStream)
    End Interface

    Public Interface IPropertySet
        ReadOnly Property Count() As Integer
        Function GetProperty(ByVal Name As String) As Object
        Sub SetProperty(ByVal Name As String, ByVal Value As Object)
        Sub RemoveProperties(ByVal Name As String)
        Sub GetAllProperties(ByRef Names As Object, ByRef Values As Object)
    End Interface

    ''' <summary>Named values in the order they were first set; a name that is not held gives Nothing.</summary>
    Public Class PropertySet
        Implements IPropertySet, ICloneable
        Private ReadOnly m_names As New List(Of String)
        Private ReadOnly m_values As New List(Of Object)

        Public ReadOnly Property Count() As Integer Implements IPropertySet.Count
            Get
                Return m_names.Count
            End Get
        End Property

        Private Function IndexOf(ByVal Name As String) As Integer
            Return m_names.FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetProperty(ByVal Name As String) As Object Implements IPropertySet.GetProperty
            Dim i As Integer = IndexOf(Name)
            If i < 0 Then Return Nothing
            Return m_values(i)
        End Function

        Public Sub SetProperty(ByVal Name As String, ByVal Value As Object) Implements IPropertySet.SetProperty
            Dim i As Integer = IndexOf(Name)
            If i < 0 Then
                m_names.Add(Name)
                m_values.Add(Value)
            Else
                m_values(i) = Value
            End If
        End Sub

        Public Sub RemoveProperties(ByVal Name As String) Implements IPropertySet.RemoveProperties
            Dim i As Integer = IndexOf(Name)
            If i < 0 Then Exit Sub
            m_names.RemoveAt(i)
            m_values.RemoveAt(i)
        End Sub

        Public Sub GetAllProperties(ByRef Names As Object, ByRef Values As Object) Implements IPropertySet.GetAllProperties
            Names = m_names.ToArray()
            Values = m_values.ToArray()
        End Sub

        ''' <summary>
        ''' Values are shared, not copied, so a PropertySet copied through ObjectCopy here still
        ''' points at the same objects.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim pCopy As New PropertySet
            For i As Integer = 0 To m_names.Count - 1
                pCopy.SetProperty(m_names(i), m_values(i))
            Next
            Return pCopy
        End Function
    End Class

    Public Interface IObjectCopy
        Function Copy(ByVal pInObject As Object) As Object
    End Interface

    ''' <summary>Copies an object that can clone itself deeply (page layouts, elements, property sets).</summary>
    Public Class ObjectCopy
        Implements IObjectCopy
        ''' <summary>
        ''' This stub only copies objects that implement ICloneable and throws InvalidCastException
        ''' for anything else. The real ObjectCopy copies through persistence.
        ''' </summary>
        Public Function Copy(ByVal pInObject As Object) As Object Implements IObjectCopy.Copy
            Return DirectCast(pInObject, ICloneable).Clone()
        End Function
    End Class

    Public Class ObjectCopyClass
        Inherits ObjectCopy
    End Class

    Public Interface ISet
        ReadOnly Property Count() As Integer
        Sub Add(ByVal unk As Object)
    End Interface

    Public Class [Set]
        Implements ISet
        Private ReadOnly m_items As New List(Of Object)

        Public ReadOnly Property Count() As Integer Implements ISet.Count
            Get
                Return m_items.Count
            End Get
        End Property

        Public Sub Add(ByVal unk As Object) Implements ISet.Add
            If Not m_items.Contains(unk) Then m_items.Add(unk)
        End Sub
    End Class

End Namespace
