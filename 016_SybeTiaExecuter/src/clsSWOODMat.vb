' Maps an XML catalogue onto plain classes that XmlSerializer reads and writes. The catalogue
' holds materials with layers and named properties, edge bands with properties and width-dependent
' references, and shapes, end shapes and additional shapes. None of the classes holds logic: each
' property only stores and returns a private backing field. On reading, the serializer builds each
' object with its parameterless constructor and then sets only the members found in the XML, so
' the field initializers are the values that absent attributes keep. SWOODMatMaterial and
' SWOODMatEdgeBand own arrays of the smaller classes, and SWOODMatShape owns one
' SWOODMatShapeProperties wrapping one SWOODMatShapePropertiesProperty. All twelve classes declare
' the same namespace in XmlTypeAttribute, so changing it in one class and not the others splits a
' document across two namespaces.
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' One material record. Serializable marks the type for runtime serialization.
''' DesignerCategory("code") makes Visual Studio open the file as code rather than in a designer.
''' AnonymousType:=True keeps the type from being emitted as a named schema type. Each member marked
''' XmlAttributeAttribute becomes an attribute of the material element, and the two arrays become
''' wrapper child elements. There is no explicit constructor, and XmlSerializer needs the implicit
''' parameterless one.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatMaterial
    ''' <summary>
    ''' Nothing by default, so a material read from XML without a Layers wrapper keeps Nothing
    ''' rather than an empty array, and callers must check before looping. The getter hands out the
    ''' stored array itself, not a copy, so changing its items changes this material.
    ''' </summary>
    Private layersField() As SWOODMatMaterialLayer

    ''' <summary>
    ''' Same Nothing-by-default rule as layersField; an empty Properties wrapper in the XML gives a
    ''' zero-length array instead.
    ''' </summary>
    Private propertiesField() As SWOODMatMaterialProperty

    ''' <summary>
    ''' Placeholder text that a new instance, or XML without a Name attribute, ends up with; nothing
    ''' here checks that names are unique.
    ''' </summary>
    Private nameField As String = "{New Material}"

    Private descriptionField As String = ""

    Private pathField As String = ""

    ''' <summary>
    ''' Thickness is kept as text, and CStr(-1) makes the default the string "-1". Callers that need
    ''' a number must parse it themselves, and whatever text was read is written back unchanged.
    ''' </summary>
    Private thicknessField As String = CStr(-1)

    ''' <summary>
    ''' Byte members accept only 0 to 255; a value such as 300 or -1 in the XML makes
    ''' deserialization throw rather than clamp.
    ''' </summary>
    Private fiberMaterialField As Byte = 0

    Private costField As Decimal = 0

    ''' <summary>
    ''' A new or attribute-less material reports a density of 1000, not zero, so computations using
    ''' it never divide by a zero default.
    ''' </summary>
    Private densityField As Decimal = 1000

    ''' <summary>
    ''' No initializer, so this is Nothing. XmlSerializer writes no attribute for a Nothing string,
    ''' so Color and the other uninitialized strings below disappear from the output until set.
    ''' </summary>
    Private colorField As String

    Private textureField As String

    ''' <summary>
    ''' The default is 1, not 0; a material whose XML omits TextureDirection still reads as 1.
    ''' </summary>
    Private textureDirectionField As Byte = 1

    ''' <summary>
    ''' Left at 0 without an initializer. Value types are always written, so output carries
    ''' SawStock="0" even if the source XML never had it.
    ''' </summary>
    Private sawStockField As Byte

    Private sawReferenceField As String

    Private sawFiberField As Byte

    ''' <summary>
    ''' A factor of 1.0 by default, so multiplying by it leaves a value unchanged when the attribute
    ''' is missing.
    ''' </summary>
    Private fiberSpeedFactorField As Double = 1.0R

    Private fiberAngleCorrectionField As Double = 0.0R

    ''' <summary>
    ''' Free text with a default of "MainPanel". Any string read from XML is accepted, because no
    ''' list of allowed values is checked here.
    ''' </summary>
    Private materialTypeField As String = "MainPanel"

    ''' <summary>
    ''' Same free-text rule as materialTypeField, with a default of "Surface".
    ''' </summary>
    Private materialCostingTypeField As String = "Surface"

    Private topColorField As String

    Private topTextureField As String

    ''' <summary>
    ''' Doubles are read and written with XmlConvert, so the XML must use a period as the decimal
    ''' separator whatever the machine culture.
    ''' </summary>
    Private topTextureAngleField As Double = 0.0R

    Private topTextureImageDirectionField As Byte = 1

    Private bottomColorField As String

    Private bottomTextureField As String

    Private bottomTextureAngleField As Double = 0.0R

    Private bottomTextureImageDirectionField As Byte = 1

    ''' <summary>
    ''' Default text written for a new material; it is stored and returned as-is.
    ''' </summary>
    Private sWMaterialField As String = "0_NEW MATERIAL"

    Private laminateImpactOnPanelThicknessField As Integer = 0

    Private allowThicknessCalibrationField As Boolean = False

    ''' <summary>
    ''' The default is NaN rather than 0. XmlConvert writes it as "NaN" and reads it back. Test it
    ''' with Single.IsNaN, because NaN = NaN is False in VB.
    ''' </summary>
    Private minThicknessCalibrationField As Single = Single.NaN

    ''' <summary>
    ''' Defaults to 1D, like fiberSpeedFactorField, so a missing attribute leaves costs unscaled.
    ''' </summary>
    Private machiningCostFactorField As Decimal = 1D

    Private sWTextureHeightField As Decimal = 0

    ''' <summary>
    ''' UInteger accepts 0 to 4294967295; a negative number in the XML fails on reading.
    ''' </summary>
    Private endTextureField As UInteger = 0

    Private topTextureHeightField As Byte = 0

    Private bottomTextureHeightField As Byte = 0

    ''' <summary>
    ''' SByte accepts -128 to 127. This value is written only when EdgeBandListSpecified is True.
    ''' </summary>
    Private edgeBandListField As SByte = 0

    ''' <summary>
    ''' Backing store for the XmlSerializer "Specified" convention on EdgeBandList; False means the
    ''' attribute is left out of the output.
    ''' </summary>
    Private edgeBandListFieldSpecified As Boolean = False

    Private imageField As String

    Private transparencyField As Decimal = 0

    ''' <summary>
    ''' Specified flag for transparencyField; while it stays False, Transparency is not written.
    ''' </summary>
    Private transparencyFieldSpecified As Boolean = False

    ''' <summary>
    ''' Produces a Layers element holding one Layer element per item. IsNullable:=False means
    ''' Nothing entries are skipped rather than written as nil elements, so a three-slot array with
    ''' one Nothing round-trips as two layers.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Layer", IsNullable:=False)>
    Public Property Layers() As SWOODMatMaterialLayer()
        Get
            Return Me.layersField
        End Get
        Set
            Me.layersField = value
        End Set
    End Property

    ''' <summary>
    ''' Same wrapper pattern as Layers, with each entry written as a Property element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Property", IsNullable:=False)>
    Public Property Properties() As SWOODMatMaterialProperty()
        Get
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Path() As String
        Get
            Return Me.pathField
        End Get
        Set
            Me.pathField = value
        End Set
    End Property

    ''' <summary>
    ''' Typed as String to match thicknessField, so a value such as "18,5" is written exactly as
    ''' set, with no numeric formatting applied.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Thickness() As String
        Get
            Return Me.thicknessField
        End Get
        Set
            Me.thicknessField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property FiberMaterial() As Byte
        Get
            Return Me.fiberMaterialField
        End Get
        Set
            Me.fiberMaterialField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Cost() As Decimal
        Get
            Return Me.costField
        End Get
        Set
            Me.costField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Density() As Decimal
        Get
            Return Me.densityField
        End Get
        Set
            Me.densityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Color() As String
        Get
            Return Me.colorField
        End Get
        Set
            Me.colorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Texture() As String
        Get
            Return Me.textureField
        End Get
        Set
            Me.textureField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TextureDirection() As Byte
        Get
            Return Me.textureDirectionField
        End Get
        Set
            Me.textureDirectionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property SawStock() As Byte
        Get
            Return Me.sawStockField
        End Get
        Set
            Me.sawStockField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property SawReference() As String
        Get
            Return Me.sawReferenceField
        End Get
        Set
            Me.sawReferenceField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property SawFiber() As Byte
        Get
            Return Me.sawFiberField
        End Get
        Set
            Me.sawFiberField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property FiberSpeedFactor() As Double
        Get
            Return Me.fiberSpeedFactorField
        End Get
        Set
            Me.fiberSpeedFactorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property FiberAngleCorrection() As Double
        Get
            Return Me.fiberAngleCorrectionField
        End Get
        Set
            Me.fiberAngleCorrectionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property MaterialType() As String
        Get
            Return Me.materialTypeField
        End Get
        Set
            Me.materialTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property MaterialCostingType() As String
        Get
            Return Me.materialCostingTypeField
        End Get
        Set
            Me.materialCostingTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TopColor() As String
        Get
            Return Me.topColorField
        End Get
        Set
            Me.topColorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TopTexture() As String
        Get
            Return Me.topTextureField
        End Get
        Set
            Me.topTextureField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TopTextureAngle() As Double
        Get
            Return Me.topTextureAngleField
        End Get
        Set
            Me.topTextureAngleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TopTextureImageDirection() As Byte
        Get
            Return Me.topTextureImageDirectionField
        End Get
        Set
            Me.topTextureImageDirectionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property BottomColor() As String
        Get
            Return Me.bottomColorField
        End Get
        Set
            Me.bottomColorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property BottomTexture() As String
        Get
            Return Me.bottomTextureField
        End Get
        Set
            Me.bottomTextureField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property BottomTextureAngle() As Double
        Get
            Return Me.bottomTextureAngleField
        End Get
        Set
            Me.bottomTextureAngleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property BottomTextureImageDirection() As Byte
        Get
            Return Me.bottomTextureImageDirectionField
        End Get
        Set
            Me.bottomTextureImageDirectionField = value
        End Set
    End Property

    ''' <summary>
    ''' The attribute name comes from the property, not the field, so renaming this property changes
    ''' the XML it reads and writes.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property EndTexture() As UInteger
        Get
            Return Me.endTextureField
        End Get
        Set
            Me.endTextureField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property SWMaterial() As String
        Get
            Return Me.sWMaterialField
        End Get
        Set
            Me.sWMaterialField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property LaminateImpactOnPanelThickness() As Integer
        Get
            Return Me.laminateImpactOnPanelThicknessField
        End Get
        Set
            Me.laminateImpactOnPanelThicknessField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property AllowThicknessCalibration() As Boolean
        Get
            Return Me.allowThicknessCalibrationField
        End Get
        Set
            Me.allowThicknessCalibrationField = value
        End Set
    End Property

    ''' <summary>
    ''' Single values round-trip through XmlConvert, including NaN; precision is that of Single, not
    ''' Double.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property MinThicknessCalibration() As Single
        Get
            Return Me.minThicknessCalibrationField
        End Get
        Set
            Me.minThicknessCalibrationField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property MachiningCostFactor() As Decimal
        Get
            Return Me.machiningCostFactorField
        End Get
        Set
            Me.machiningCostFactorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property SWTextureHeight() As Decimal
        Get
            Return Me.sWTextureHeightField
        End Get
        Set
            Me.sWTextureHeightField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TopTextureHeight() As Byte
        Get
            Return Me.topTextureHeightField
        End Get
        Set
            Me.topTextureHeightField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property BottomTextureHeight() As Byte
        Get
            Return Me.bottomTextureHeightField
        End Get
        Set
            Me.bottomTextureHeightField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property EdgeBandList() As SByte
        Get
            Return Me.edgeBandListField
        End Get
        Set
            Me.edgeBandListField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. The serializer writes EdgeBandList only
    ''' while this is True, and on reading sets it to True when the attribute is present. Example:
    ''' set EdgeBandList to 5 but leave this False; the attribute is omitted, and reading the file
    ''' back yields the field default 0.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property EdgeBandListSpecified() As Boolean
        Get
            Return Me.edgeBandListFieldSpecified
        End Get
        Set
            Me.edgeBandListFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing by default, so no Image attribute is written until one is assigned.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Image() As String
        Get
            Return Me.imageField
        End Get
        Set
            Me.imageField = value
        End Set
    End Property

    ''' <summary>
    ''' Decimal is written in invariant form, for example 0.25, and is only emitted when
    ''' TransparencySpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Transparency() As Decimal
        Get
            Return Me.transparencyField
        End Get
        Set
            Me.transparencyField = value
        End Set
    End Property

    ''' <summary>
    ''' Same Specified convention as EdgeBandListSpecified. Setting Transparency to 0.5 without
    ''' setting this to True loses the value on a save-and-reload, which gives back 0.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>
    Public Property TransparencySpecified() As Boolean
        Get
            Return Me.transparencyFieldSpecified
        End Get
        Set
            Me.transparencyFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' One entry of SWOODMatMaterial.Layers, written as a Layer element whose members are all
''' attributes; it carries the same serialization attributes as SWOODMatMaterial.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatMaterialLayer
    ''' <summary>
    ''' Nothing by default, so no MaterialName attribute is written until set; nothing here checks
    ''' that it names a material that exists.
    ''' </summary>
    Private materialNameField As String

    ''' <summary>
    ''' No initializer, so a layer read without this attribute reports 0.
    ''' </summary>
    Private grainDirectionFromMainField As Byte

    ''' <summary>
    ''' Byte holds whole numbers only, so a fractional value such as 1.5 in the XML makes reading
    ''' fail rather than round.
    ''' </summary>
    Private stockOffsetField As Byte

    ''' <summary>
    ''' Free text, left as Nothing by default and omitted from output until set.
    ''' </summary>
    Private layerTypeField As String

    ''' <summary>
    ''' Whole numbers 0 to 255, like stockOffsetField; larger widths cannot be stored in this
    ''' member.
    ''' </summary>
    Private frameWidthField As Byte

    ''' <summary>
    ''' Same Byte range as frameWidthField, read and written independently of it.
    ''' </summary>
    Private frameMinLengthField As Byte

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property MaterialName() As String
        Get
            Return Me.materialNameField
        End Get
        Set
            Me.materialNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property GrainDirectionFromMain() As Byte
        Get
            Return Me.grainDirectionFromMainField
        End Get
        Set
            Me.grainDirectionFromMainField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property StockOffset() As Byte
        Get
            Return Me.stockOffsetField
        End Get
        Set
            Me.stockOffsetField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property LayerType() As String
        Get
            Return Me.layerTypeField
        End Get
        Set
            Me.layerTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property FrameWidth() As Byte
        Get
            Return Me.frameWidthField
        End Get
        Set
            Me.frameWidthField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property FrameMinLength() As Byte
        Get
            Return Me.frameMinLengthField
        End Get
        Set
            Me.frameMinLengthField = value
        End Set
    End Property
End Class

''' <summary>
''' A name/value pair inside SWOODMatMaterial.Properties. Both members are strings, so any value is
''' kept as text and callers convert it themselves.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatMaterialProperty
    ''' <summary>
    ''' The placeholder defaults make a freshly created property visible in output, since
    ''' non-Nothing strings are always written.
    ''' </summary>
    Private nameField As String = "{New Property}"

    Private valueField As String = "{New Prop. Value}"

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' Describes a property by name, description, default value and type, all as text; no other class
''' in this file refers to it. Every field lacks an initializer, so a new instance writes no
''' attributes until members are set.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatPropertyDefinition1
    Private nameField As String

    Private descriptionField As String

    Private defaultValueField As String

    ''' <summary>
    ''' Backing field for [Type]; no check ties its text to the format of DefaultValue.
    ''' </summary>
    Private typeField As String

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property DefaultValue() As String
        Get
            Return Me.defaultValueField
        End Get
        Set
            Me.defaultValueField = value
        End Set
    End Property

    ''' <summary>
    ''' The brackets escape the VB keyword Type. The serialized attribute is still named "Type".
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property [Type]() As String
        Get
            Return Me.typeField
        End Get
        Set
            Me.typeField = value
        End Set
    End Property
End Class

''' <summary>
''' One edge band record, with the same serialization attributes as SWOODMatMaterial. It has two
''' wrapper arrays and a set of attributes whose defaults come from the field initializers below.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatEdgeBand
    ''' <summary>
    ''' Nothing until the XML supplies a Properties wrapper or a caller assigns an array; the getter
    ''' returns the stored reference.
    ''' </summary>
    Private propertiesField() As SWOODMatEdgeBandProperty

    ''' <summary>
    ''' Holds the width-dependent entries; Nothing when the XML has no WidthConditionnedDatas
    ''' wrapper.
    ''' </summary>
    Private widthConditionnedDatasField() As SWOODMatEdgeBandWidthConditionnedData

    Private nameField As String = "{New Orla}"

    ''' <summary>
    ''' UShort accepts 0 to 65535; negative or larger IDs in the XML fail on reading.
    ''' </summary>
    Private idField As UShort = 0

    Private descriptionField As String = ""

    ''' <summary>
    ''' The default path is a fixed folder-like string that a new edge band carries until changed.
    ''' </summary>
    Private pathField As String = "00_Generico"

    Private costField As Decimal = 0

    Private referenceField As String = ""

    ''' <summary>
    ''' Initialized to an empty string rather than Nothing, so Thickness="" is written even when no
    ''' thickness was given, unlike colorField.
    ''' </summary>
    Private thicknessField As String = ""

    Private colorField As String

    Private imagePathField As String = ""

    ''' <summary>
    ''' The default -1 fits because the type is SByte; -1 here is a stored value only, with no
    ''' meaning applied in this class.
    ''' </summary>
    Private creationCorpsField As SByte = -1

    Private stockOffsetField As Decimal = 0

    ''' <summary>
    ''' WidthMin, WidthMax and Width are stored independently and all default to 0. No ordering
    ''' between them is checked here, so callers must validate WidthMin ≤ Width ≤ WidthMax
    ''' themselves.
    ''' </summary>
    Private widthMinField As Decimal = 0

    Private widthMaxField As Decimal = 0

    Private widthField As Decimal = 0

    Private forceStockExclusionField As Boolean = False

    ''' <summary>
    ''' ShapeID, ShapingID and EndShapeID all default to -1 and share the SByte range of -128 to
    ''' 127.
    ''' </summary>
    Private shapeIDField As SByte = -1

    Private shapingIDField As SByte = -1

    Private endShapeIDField As SByte = -1

    Private useMitreCutField As Boolean = False

    ''' <summary>
    ''' Defaults to 1 rather than 0, so a band read without TextureHeight reports 1.
    ''' </summary>
    Private textureHeightField As Byte = 1

    ''' <summary>
    ''' Also defaults to -1, in the same SByte range as the other shape IDs.
    ''' </summary>
    Private eBAdditionalShapeIDField As SByte = -1

    Private eBAdditionalShape_UserCanChangeItField As Boolean = False

    ''' <summary>
    ''' Free text defaulting to "None"; any string from the XML is kept.
    ''' </summary>
    Private eBAdditionalShape_NotAllowedEdgeBehaviorField As String = "None"

    ''' <summary>
    ''' Items are written as Property elements, the same item name that SWOODMatMaterial uses. They
    ''' live inside this class's own Properties wrapper and deserialize to SWOODMatEdgeBandProperty.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Property", IsNullable:=False)>
    Public Property Properties() As SWOODMatEdgeBandProperty()
        Get
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property

    ''' <summary>
    ''' Each entry is written as a WidthConditionnedData element inside a WidthConditionnedDatas
    ''' wrapper; Nothing entries are skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("WidthConditionnedData", IsNullable:=False)>
    Public Property WidthConditionnedDatas() As SWOODMatEdgeBandWidthConditionnedData()
        Get
            Return Me.widthConditionnedDatasField
        End Get
        Set
            Me.widthConditionnedDatasField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ID() As UShort
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Path() As String
        Get
            Return Me.pathField
        End Get
        Set
            Me.pathField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Cost() As Decimal
        Get
            Return Me.costField
        End Get
        Set
            Me.costField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Reference() As String
        Get
            Return Me.referenceField
        End Get
        Set
            Me.referenceField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Thickness() As String
        Get
            Return Me.thicknessField
        End Get
        Set
            Me.thicknessField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Color() As String
        Get
            Return Me.colorField
        End Get
        Set
            Me.colorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ImagePath() As String
        Get
            Return Me.imagePathField
        End Get
        Set
            Me.imagePathField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property CreationCorps() As SByte
        Get
            Return Me.creationCorpsField
        End Get
        Set
            Me.creationCorpsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property StockOffset() As Decimal
        Get
            Return Me.stockOffsetField
        End Get
        Set
            Me.stockOffsetField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property WidthMin() As Decimal
        Get
            Return Me.widthMinField
        End Get
        Set
            Me.widthMinField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property WidthMax() As Decimal
        Get
            Return Me.widthMaxField
        End Get
        Set
            Me.widthMaxField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Width() As Decimal
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ForceStockExclusion() As Boolean
        Get
            Return Me.forceStockExclusionField
        End Get
        Set
            Me.forceStockExclusionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ShapeID() As SByte
        Get
            Return Me.shapeIDField
        End Get
        Set
            Me.shapeIDField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ShapingID() As SByte
        Get
            Return Me.shapingIDField
        End Get
        Set
            Me.shapingIDField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property EndShapeID() As SByte
        Get
            Return Me.endShapeIDField
        End Get
        Set
            Me.endShapeIDField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property UseMitreCut() As Boolean
        Get
            Return Me.useMitreCutField
        End Get
        Set
            Me.useMitreCutField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property TextureHeight() As Byte
        Get
            Return Me.textureHeightField
        End Get
        Set
            Me.textureHeightField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property EBAdditionalShapeID() As SByte
        Get
            Return Me.eBAdditionalShapeIDField
        End Get
        Set
            Me.eBAdditionalShapeIDField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property EBAdditionalShape_UserCanChangeIt() As Boolean
        Get
            Return Me.eBAdditionalShape_UserCanChangeItField
        End Get
        Set
            Me.eBAdditionalShape_UserCanChangeItField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property EBAdditionalShape_NotAllowedEdgeBehavior() As String
        Get
            Return Me.eBAdditionalShape_NotAllowedEdgeBehaviorField
        End Get
        Set
            Me.eBAdditionalShape_NotAllowedEdgeBehaviorField = value
        End Set
    End Property
End Class

''' <summary>
''' Same layout and placeholder defaults as SWOODMatMaterialProperty. The two are separate types, so
''' an array of one cannot be assigned to the other without copying each pair.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatEdgeBandProperty
    Private nameField As String = "{New Property}"

    Private valueField As String = "{New Prop. Value}"

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' One width range with a reference string, stored in SWOODMatEdgeBand.WidthConditionnedDatas. The
''' class only stores the bounds and flags; testing a width against them is left to the caller.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatEdgeBandWidthConditionnedData
    ''' <summary>
    ''' StrictRangeMin and StrictRangeMax default to False and are stored apart from the bounds they
    ''' qualify.
    ''' </summary>
    Private strictRangeMinField As Boolean

    Private strictRangeMaxField As Boolean

    ''' <summary>
    ''' Both range bounds default to 0, so a new entry has an empty 0-to-0 range until set.
    ''' </summary>
    Private widthRangeMinField As Decimal

    Private widthRangeMaxField As Decimal

    ''' <summary>
    ''' Nothing by default, so the Reference attribute is omitted on write until assigned.
    ''' </summary>
    Private referenceField As String

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property StrictRangeMin() As Boolean
        Get
            Return Me.strictRangeMinField
        End Get
        Set
            Me.strictRangeMinField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property StrictRangeMax() As Boolean
        Get
            Return Me.strictRangeMaxField
        End Get
        Set
            Me.strictRangeMaxField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property WidthRangeMin() As Decimal
        Get
            Return Me.widthRangeMinField
        End Get
        Set
            Me.widthRangeMinField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property WidthRangeMax() As Decimal
        Get
            Return Me.widthRangeMaxField
        End Get
        Set
            Me.widthRangeMaxField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Reference() As String
        Get
            Return Me.referenceField
        End Get
        Set
            Me.referenceField = value
        End Set
    End Property
End Class

''' <summary>
''' One shape record with the same serialization attributes as SWOODMatMaterial. Its Properties
''' member has no XmlAttributeAttribute, so it is written as a child element, while the other
''' members are attributes.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatShape
    ''' <summary>
    ''' Nothing by default; when Nothing, the serializer writes no Properties child element.
    ''' </summary>
    Private propertiesField As SWOODMatShapeProperties

    Private nameField As String

    ''' <summary>
    ''' Byte, so IDs range from 0 to 255 and cannot hold negative values.
    ''' </summary>
    Private idField As Byte

    Private descriptionField As String

    Private pathField As String

    ''' <summary>
    ''' The top and bottom dimensions and radii are six independent Decimal values, all 0 by default
    ''' and read with a period as the decimal separator.
    ''' </summary>
    Private top_LXField As Decimal

    Private top_LYField As Decimal

    Private top_RadiusField As Decimal

    Private bottom_LXField As Decimal

    Private bottom_LYField As Decimal

    Private bottom_RadiusField As Decimal

    ''' <summary>
    ''' With no XML attribute marker, this maps to a child element named Properties that contains
    ''' one Property element.
    ''' </summary>
    Public Property Properties() As SWOODMatShapeProperties
        Get
            Return Me.propertiesField
        End Get
        Set
            Me.propertiesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ID() As Byte
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Path() As String
        Get
            Return Me.pathField
        End Get
        Set
            Me.pathField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Top_LX() As Decimal
        Get
            Return Me.top_LXField
        End Get
        Set
            Me.top_LXField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Top_LY() As Decimal
        Get
            Return Me.top_LYField
        End Get
        Set
            Me.top_LYField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Top_Radius() As Decimal
        Get
            Return Me.top_RadiusField
        End Get
        Set
            Me.top_RadiusField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Bottom_LX() As Decimal
        Get
            Return Me.bottom_LXField
        End Get
        Set
            Me.bottom_LXField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Bottom_LY() As Decimal
        Get
            Return Me.bottom_LYField
        End Get
        Set
            Me.bottom_LYField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Bottom_Radius() As Decimal
        Get
            Return Me.bottom_RadiusField
        End Get
        Set
            Me.bottom_RadiusField = value
        End Set
    End Property
End Class

''' <summary>
''' A wrapper with the same serialization attributes as SWOODMatMaterial. It holds a single
''' SWOODMatShapePropertiesProperty, not an array, so each shape stores at most one name/value pair.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatShapeProperties
    Private propertyField As SWOODMatShapePropertiesProperty

    ''' <summary>
    ''' The brackets escape the VB keyword Property. The child element is still named "Property".
    ''' </summary>
    Public Property [Property]() As SWOODMatShapePropertiesProperty
        Get
            Return Me.propertyField
        End Get
        Set
            Me.propertyField = value
        End Set
    End Property
End Class

''' <summary>
''' A name/value pair whose Value is a Byte, unlike the string Value of the other property classes.
''' XML text such as "abc" or "300" in Value makes reading fail.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatShapePropertiesProperty
    Private nameField As String

    ''' <summary>
    ''' No initializer, so the value is 0 until set or read.
    ''' </summary>
    Private valueField As Byte

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Value() As Byte
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' An end shape record with the same serialization attributes as SWOODMatMaterial; all members are
''' attributes, and the string members default to Nothing and are omitted until set.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatEndShape
    Private nameField As String

    Private idField As Byte

    Private descriptionField As String

    Private pathField As String

    ''' <summary>
    ''' Decimal radius defaulting to 0; nothing here rejects negative values.
    ''' </summary>
    Private radiusField As Decimal

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ID() As Byte
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Path() As String
        Get
            Return Me.pathField
        End Get
        Set
            Me.pathField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Radius() As Decimal
        Get
            Return Me.radiusField
        End Get
        Set
            Me.radiusField = value
        End Set
    End Property
End Class

''' <summary>
''' An additional shape record with the same serialization attributes as SWOODMatMaterial. Profil is
''' written as a child element with text content, and the remaining members are attributes.
''' </summary>
<System.SerializableAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True,
                                            [Namespace]:="http://www.eficad.com//SWOODMat")>
Public Class SWOODMatAdditionalShape
    ''' <summary>
    ''' Nothing by default, in which case no Profil element is written.
    ''' </summary>
    Private profilField As String

    Private idField As Byte

    Private nameField As String

    Private descriptionField As String

    Private additionalShapeTypeField As String

    Private positionField As String

    ''' <summary>
    ''' AllowedEdges and AllowedStockEdges are stored as plain strings; their contents are neither
    ''' parsed nor checked in this class.
    ''' </summary>
    Private allowedEdgesField As String

    Private allowedStockEdgesField As String

    ''' <summary>
    ''' No initializer, so this is False unless the XML or a caller sets it.
    ''' </summary>
    Private isRemovedFromEBField As Boolean

    ''' <summary>
    ''' Lacking XmlAttributeAttribute, this maps to a child element. Its text may contain characters
    ''' that would be awkward in an attribute; the serializer escapes them either way.
    ''' </summary>
    Public Property Profil() As String
        Get
            Return Me.profilField
        End Get
        Set
            Me.profilField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property ID() As Byte
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property AdditionalShapeType() As String
        Get
            Return Me.additionalShapeTypeField
        End Get
        Set
            Me.additionalShapeTypeField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property Position() As String
        Get
            Return Me.positionField
        End Get
        Set
            Me.positionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property AllowedEdges() As String
        Get
            Return Me.allowedEdgesField
        End Get
        Set
            Me.allowedEdgesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property AllowedStockEdges() As String
        Get
            Return Me.allowedStockEdgesField
        End Get
        Set
            Me.allowedStockEdgesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlAttributeAttribute()>
    Public Property IsRemovedFromEB() As Boolean
        Get
            Return Me.isRemovedFromEBField
        End Get
        Set
            Me.isRemovedFromEBField = value
        End Set
    End Property
End Class
