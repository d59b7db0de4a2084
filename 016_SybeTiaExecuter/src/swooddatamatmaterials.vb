' Classes for XmlSerializer that map a materials and edge-band document. SWOODMat is the root
' element and holds one array per section, each written as a wrapper element named after the
' property and containing items with a fixed element name. Version and LengthUnit are written as
' attributes on the root. SWOODMatPropertyDefinition maps one property definition whose four
' members are all attributes. Each property passes straight through to its backing field with no
' checks.
Imports System.Xml.Serialization

''' <summary>
''' AnonymousType makes the serializer treat this as an anonymous schema type. XmlRoot with
''' IsNullable False means a Nothing root is not written as an xsi:nil element.
''' </summary>
<Serializable()>
<System.ComponentModel.DesignerCategory("code")>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.eficad.com//SWOODMat")>
<XmlRoot([Namespace]:="http://www.eficad.com//SWOODMat", IsNullable:=False)>
Public Class SWOODMat
    ''' <summary>
    ''' Property definitions for materials; edge-band definitions use the separate
    ''' SWOODMatPropertyDefinition1 type.
    ''' </summary>
    Private materialsPropertiesField() As SWOODMatPropertyDefinition

    Private materialsField() As SWOODMatMaterial

    Private edgeBandsPropertiesField() As SWOODMatPropertyDefinition1

    Private edgeBandsField() As SWOODMatEdgeBand

    Private edgeBandsShapesField() As SWOODMatShape

    ''' <summary>
    ''' Typed as Object, so the serializer has no declared shape for this element, and complex
    ''' content it cannot map to a known type is read back as raw XML nodes.
    ''' </summary>
    Private edgeBandsShapingsField As Object

    Private edgeBandsEndShapesField() As SWOODMatEndShape

    Private edgeBandsAdditionalShapesField() As SWOODMatAdditionalShape

    ''' <summary>
    ''' Stored as a Byte, so an attribute value outside 0 to 255 fails deserialization.
    ''' </summary>
    Private versionField As Byte

    Private lengthUnitField As String

    ''' <summary>
    ''' XmlArrayItem names each child element and the property name becomes the wrapper, e.g.
    ''' &lt;MaterialsProperties&gt;&lt;PropertyDefinition .../&gt;&lt;/MaterialsProperties&gt;.
    ''' IsNullable False means Nothing entries are skipped instead of written as nil, and a Nothing
    ''' array leaves out the wrapper.
    ''' </summary>
    <XmlArrayItem("PropertyDefinition", IsNullable:=False)>
    Public Property MaterialsProperties() As SWOODMatPropertyDefinition()
        Get
            Return Me.materialsPropertiesField
        End Get
        Set
            Me.materialsPropertiesField = value
        End Set
    End Property

    <XmlArrayItem("Material", IsNullable:=False)>
    Public Property Materials() As SWOODMatMaterial()
        Get
            Return Me.materialsField
        End Get
        Set
            Me.materialsField = value
        End Set
    End Property

    <XmlArrayItem("PropertyDefinition", IsNullable:=False)>
    Public Property EdgeBandsProperties() As SWOODMatPropertyDefinition1()
        Get
            Return Me.edgeBandsPropertiesField
        End Get
        Set
            Me.edgeBandsPropertiesField = value
        End Set
    End Property

    <XmlArrayItem("EdgeBand", IsNullable:=False)>
    Public Property EdgeBands() As SWOODMatEdgeBand()
        Get
            Return Me.edgeBandsField
        End Get
        Set
            Me.edgeBandsField = value
        End Set
    End Property

    <XmlArrayItem("Shape", IsNullable:=False)>
    Public Property EdgeBandsShapes() As SWOODMatShape()
        Get
            Return Me.edgeBandsShapesField
        End Get
        Set
            Me.edgeBandsShapesField = value
        End Set
    End Property

    ''' <summary>
    ''' Has no XmlArrayItem, so it is a single element with no declared item type.
    ''' </summary>
    Public Property EdgeBandsShapings() As Object
        Get
            Return Me.edgeBandsShapingsField
        End Get
        Set
            Me.edgeBandsShapingsField = value
        End Set
    End Property

    <XmlArrayItem("EndShape", IsNullable:=False)>
    Public Property EdgeBandsEndShapes() As SWOODMatEndShape()
        Get
            Return Me.edgeBandsEndShapesField
        End Get
        Set
            Me.edgeBandsEndShapesField = value
        End Set
    End Property

    <XmlArrayItem("AdditionalShape", IsNullable:=False)>
    Public Property EdgeBandsAdditionalShapes() As SWOODMatAdditionalShape()
        Get
            Return Me.edgeBandsAdditionalShapesField
        End Get
        Set
            Me.edgeBandsAdditionalShapesField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as an attribute of the root element rather than as a child element.
    ''' </summary>
    <XmlAttribute()>
    Public Property Version() As Byte
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property

    <XmlAttribute()>
    Public Property LengthUnit() As String
        Get
            Return Me.lengthUnitField
        End Get
        Set
            Me.lengthUnitField = value
        End Set
    End Property
End Class

''' <summary>
''' Shares the root's namespace but is not a root, and in this code it appears only as an item under
''' MaterialsProperties.
''' </summary>
<Serializable()>
<System.ComponentModel.DesignerCategory("code")>
<XmlType(AnonymousType:=True, [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatPropertyDefinition
    Private nameField As String

    Private descriptionField As String

    Private defaultValueField As String

    Private typeField As String

    ''' <summary>
    ''' All four members are attributes, so a definition serializes as one empty element such as
    ''' &lt;PropertyDefinition Name="..." Type="..."/&gt;. An attribute whose value is Nothing is
    ''' left out.
    ''' </summary>
    <XmlAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <XmlAttribute()>
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    <XmlAttribute()>
    Public Property DefaultValue() As String
        Get
            Return Me.defaultValueField
        End Get
        Set
            Me.defaultValueField = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a plain String, so any text is accepted with no check against a fixed set of types.
    ''' </summary>
    <XmlAttribute()>
    Public Property Type() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property
End Class
