' Host stand-in: the document file, plain XML that a person can also write by hand. It holds the page
' layout's elements (map frames, text, groups; each with its name, bounds and roles) and each
' extension's stream, keyed by the extension's ProgID:
'   <Document type="Document|Template">
'     <PageLayout width="8.5" height="11">
'       <MapFrame name="Main" x="1" y="1" width="6" height="8"><Role name="MapSeries" value="A;B" /></MapFrame>
'       <Text name="Title" x="1" y="9.5" width="6" height="1" text="..." />
'       <Group name="Index" x="7" y="1" width="1" height="2">...</Group>
'     </PageLayout>
'     <Extension progid="DormeNia.Extension"><Value type="Int16">3</Value>...</Extension>
'   </Document>
' A value's type is Int16, Int32, Boolean, String, Null or PageLayout (holding a <PageLayout>).
Imports System.Globalization
Imports System.Xml.Linq

''' <summary>
''' Documents are stored as XML here, unlike ArcMap, whose .mxd and .mxt files are binary, so Read
''' cannot load a document that ArcMap saved: XDocument.Load throws on it.
''' </summary>
Public Class DocumentFile
    Public Property PageLayout As IPageLayout = New PageLayout
    Public Property DocumentType As esriDocumentType
    Public ReadOnly Property Streams As New Dictionary(Of String, VariantStream)(StringComparer.OrdinalIgnoreCase)

    Public Shared Function Read(ByVal sPath As String) As DocumentFile
        Dim pRoot As XElement = XDocument.Load(sPath).Root
        Dim pFile As New DocumentFile
        If pRoot.@type = "Template" Then pFile.DocumentType = esriDocumentType.esriDocumentTypeTemplate
        If pRoot.Element("PageLayout") IsNot Nothing Then pFile.PageLayout = ReadLayout(pRoot.Element("PageLayout"))
        For Each pExtension As XElement In pRoot.Elements("Extension")
            Dim pStream As New VariantStream
            For Each pValue As XElement In pExtension.Elements("Value")
                pStream.Values.Add(ReadValue(pValue))
            Next
            pFile.Streams(pExtension.@progid) = pStream
        Next
        Return pFile
    End Function

    Public Sub Write(ByVal sPath As String)
        Dim pRoot As New XElement("Document", New XAttribute("type", If(DocumentType = esriDocumentType.esriDocumentTypeTemplate, "Template", "Document")), WriteLayout(PageLayout))
        For Each pStream As KeyValuePair(Of String, VariantStream) In Streams
            pRoot.Add(New XElement("Extension", New XAttribute("progid", pStream.Key), pStream.Value.Values.Select(AddressOf WriteValue)))
        Next
        pRoot.Save(sPath)
    End Sub

    Private Shared Function Number(ByVal sText As String) As Double
        Return If(sText Is Nothing, 0, Double.Parse(sText, CultureInfo.InvariantCulture))
    End Function

    Private Shared Function ReadValue(ByVal pValue As XElement) As Object
        Select Case pValue.@type
            Case "Int16" : Return Short.Parse(pValue.Value, CultureInfo.InvariantCulture)
            Case "Int32" : Return Integer.Parse(pValue.Value, CultureInfo.InvariantCulture)
            Case "Boolean" : Return Boolean.Parse(pValue.Value)
            Case "Null" : Return Nothing
            Case "PageLayout" : Return ReadLayout(pValue.Element("PageLayout"))
            Case Else : Return pValue.Value
        End Select
    End Function

    Private Shared Function WriteValue(ByVal pValue As Object) As XElement
        If pValue Is Nothing Then Return New XElement("Value", New XAttribute("type", "Null"))
        If TypeOf pValue Is IPageLayout Then Return New XElement("Value", New XAttribute("type", "PageLayout"), WriteLayout(DirectCast(pValue, IPageLayout)))
        Return New XElement("Value", New XAttribute("type", pValue.GetType.Name), Convert.ToString(pValue, CultureInfo.InvariantCulture))
    End Function

    Private Shared Function ReadLayout(ByVal pXml As XElement) As PageLayout
        Dim pPageLayout As New PageLayout
        If pXml.@width IsNot Nothing Then pPageLayout.Width = Number(pXml.@width)
        If pXml.@height IsNot Nothing Then pPageLayout.Height = Number(pXml.@height)
        For Each pElement As XElement In pXml.Elements
            pPageLayout.AddElement(ReadElement(pElement), 0)
        Next
        Return pPageLayout
    End Function

    Private Shared Function ReadElement(ByVal pXml As XElement) As IElement
        Dim pElement As Element
        Select Case pXml.Name.LocalName
            Case "MapFrame" : pElement = New MapFrame
            Case "Text" : pElement = New TextElement With {.Text = If(pXml.@text, "")}
            Case "Group"
                Dim pGroup As New GroupElement
                For Each pChild As XElement In pXml.Elements.Where(Function(c) c.Name.LocalName <> "Role")
                    pGroup.AddElement(ReadElement(pChild))
                Next
                pElement = pGroup
            Case Else : Throw New FormatException("Unknown element " & pXml.Name.LocalName)
        End Select
        pElement.Name = If(pXml.@name, "")
        pElement.Geometry.PutCoords(Number(pXml.@x), Number(pXml.@y), Number(pXml.@x) + Number(pXml.@width), Number(pXml.@y) + Number(pXml.@height))
        If pXml.Elements("Role").Any() Then
            Dim pRoles As New PropertySet
            For Each pRole As XElement In pXml.Elements("Role")
                pRoles.SetProperty(pRole.@name, If(pRole.@value, ""))
            Next
            pElement.CustomProperty = pRoles
        End If
        Return pElement
    End Function

    Private Shared Function WriteLayout(ByVal pLayout As IPageLayout) As XElement
        Dim pPageLayout As PageLayout = DirectCast(pLayout, PageLayout)
        Return New XElement("PageLayout", New XAttribute("width", pPageLayout.Width), New XAttribute("height", pPageLayout.Height), pPageLayout.Elements.Select(AddressOf WriteElement))
    End Function

    Private Shared Function WriteElement(ByVal pElement As IElement) As XElement
        Dim pProperties As IElementProperties = DirectCast(pElement, IElementProperties)
        Dim sKind As String = If(TypeOf pElement Is IMapFrame, "MapFrame", If(TypeOf pElement Is ITextElement, "Text", "Group"))
        Dim pEnv As ESRI.ArcGIS.Geometry.IEnvelope = pElement.Geometry
        Dim pXml As New XElement(sKind, New XAttribute("name", pProperties.Name), New XAttribute("x", pEnv.XMin), New XAttribute("y", pEnv.YMin), New XAttribute("width", pEnv.Width), New XAttribute("height", pEnv.Height))
        If TypeOf pElement Is ITextElement Then pXml.Add(New XAttribute("text", DirectCast(pElement, ITextElement).Text))
        Dim pRoles As IPropertySet = TryCast(pProperties.CustomProperty, IPropertySet)
        If pRoles IsNot Nothing Then
            Dim pNames As Object = Nothing, pValues As Object = Nothing
            pRoles.GetAllProperties(pNames, pValues)
            For i As Integer = 0 To pRoles.Count - 1
                pXml.Add(New XElement("Role", New XAttribute("name", pNames(i)), New XAttribute("value", Convert.ToString(pValues(i), CultureInfo.InvariantCulture))))
            Next
        End If
        If TypeOf pElement Is IGroupElement Then
            Dim pGroup As IGroupElement = DirectCast(pElement, IGroupElement)
            For i As Integer = 0 To pGroup.ElementCount - 1
                pXml.Add(WriteElement(pGroup.Element(i)))
            Next
        End If
        Return pXml
    End Function
End Class
