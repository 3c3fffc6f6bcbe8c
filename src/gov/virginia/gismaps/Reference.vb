' Plain public-field classes that XmlSerializer maps to and from XML elements in a single schema
' namespace, so that map-service messages can be built and read as objects. They hold scale bar
' settings, number formatting, query and map image results, find and identify results, and legend
' data. Nesting follows the fields: a legend info holds groups, groups hold classes, and each
' class holds an image result, while rows and relationships can nest inside each other to any
' depth. Many value-type fields come with a Boolean partner ending in Specified. That partner
' alone decides whether the value is written, so callers must set both.
Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace gov.virginia.gismaps
    
    ''' <summary>
    ''' ScaleBar is MustInherit, so the serializer can never create it directly. These XmlInclude
    ''' entries let it write and read an xsi:type attribute that selects AlternatingScaleBar or
    ''' SingleDivisionScaleBar. A new subclass with no XmlInclude entry here makes serialization
    ''' fail wherever a field is typed as ScaleBar.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(SingleDivisionScaleBar)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AlternatingScaleBar)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public MustInherit Class ScaleBar
        
        ''' <summary>
        ''' Unqualified form writes this child element without a namespace prefix, even though the
        ''' type itself sits in the schema namespace. Every element in the file uses the same
        ''' setting, which keeps the output consistent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public BarHeight As Double
        
        ''' <summary>
        ''' This flag is left out of the XML and only controls BarHeight. With BarHeight = 5 and the
        ''' flag False, no BarHeight element is written at all. With the flag True, the output is
        ''' &lt;BarHeight&gt;5&lt;/BarHeight&gt;. On read, the serializer sets the flag to True only
        ''' when the element is present. The same pairing holds for each later field whose name ends
        ''' in Specified.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public BarHeightSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Division As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public DivisionSpecified As Boolean
        
        ''' <summary>
        ''' Short limits this to -32768 through 32767. An XML value outside that range makes
        ''' deserialization throw instead of being clipped. The same applies to DivisionsBeforeZero
        ''' and Subdivisions.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Divisions As Short
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public DivisionsSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public DivisionsBeforeZero As Short
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public DivisionsBeforeZeroSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Subdivisions As Short
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public SubdivisionsSpecified As Boolean
        
        ''' <summary>
        ''' Enum fields are written as member names, not numbers. Reading a name the enum does not
        ''' define throws, so the enum has to match the values the service sends.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Units As esriUnits
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UnitsSpecified As Boolean
        
        ''' <summary>
        ''' Strings have no Specified partner. A value of Nothing omits the element, while an empty
        ''' string writes an empty element, so the two cases look different on the wire.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public UnitLabel As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public UnitLabelPosition As esriScaleBarPos
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UnitLabelPositionSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public UnitLabelGap As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UnitLabelGapSpecified As Boolean
        
        ''' <summary>
        ''' Nested objects such as this TextSymbol are written as child elements with their own
        ''' fields, and they are left out when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public UnitLabelSymbol As TextSymbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LabelFrequency As esriScaleBarFrequency
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LabelFrequencySpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LabelPosition As esriVertPosEnum
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LabelPositionSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LabelGap As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LabelGapSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LabelSymbol As TextSymbol
        
        ''' <summary>
        ''' The nested NumericFormat carries its own Specified flags, so a NumberFormat with no
        ''' flags set still writes an empty NumberFormat element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public NumberFormat As NumericFormat
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ResizeHint As esriScaleBarResizeHint
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ResizeHintSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Each of the seven value fields has a Specified partner. A new instance therefore writes an
    ''' empty element until the caller sets both a value and its flag.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class NumericFormat
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public RoundingOption As esriRoundingOptionEnum
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public RoundingOptionSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public RoundingValue As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public RoundingValueSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AlignmentOption As esriNumericAlignmentEnum
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AlignmentOptionSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AlignmentWidth As Integer
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AlignmentWidthSpecified As Boolean
        
        ''' <summary>
        ''' Boolean values paired with flags can be in three states: absent, true or false. With
        ''' UseSeparator = False and its flag True, the output is
        ''' &lt;UseSeparator&gt;false&lt;/UseSeparator&gt;, which differs from leaving the element
        ''' out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public UseSeparator As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public UseSeparatorSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ZeroPad As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ZeroPadSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ShowPlus As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ShowPlusSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' The serializer writes the inherited ScaleBar elements before the fields declared here. Field
    ''' declaration order therefore sets the order of elements in the output, and reordering fields
    ''' changes the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class AlternatingScaleBar
        Inherits ScaleBar
        
        ''' <summary>
        ''' The two fill symbols are separate fields, and each is left out when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FillSymbol1 As FillSymbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FillSymbol2 As FillSymbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public DivisionMarkSymbol As LineSymbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public SubdivisionMarkSymbol As LineSymbol
        
        ''' <summary>
        ''' Mark heights use the same Specified pairing as the base class. A height set without its
        ''' flag is never sent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public DivisionMarkHeight As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public DivisionMarkHeightSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public SubdivisionMarkHeight As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public SubdivisionMarkHeightSpecified As Boolean
        
        ''' <summary>
        ''' The mark position reuses the vertical position enum also used for the base class
        ''' LabelPosition.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public MarkPosition As esriVertPosEnum
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public MarkPositionSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public MarkFrequency As esriScaleBarFrequency
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public MarkFrequencySpecified As Boolean
    End Class
    
    ''' <summary>
    ''' The mark fields here repeat those in AlternatingScaleBar but are declared separately, not on
    ''' ScaleBar. Code that handles marks must therefore check which concrete subclass it holds.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class SingleDivisionScaleBar
        Inherits ScaleBar
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FillSymbol As FillSymbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public DivisionMarkSymbol As LineSymbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public SubdivisionMarkSymbol As LineSymbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public DivisionMarkHeight As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public DivisionMarkHeightSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public SubdivisionMarkHeight As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public SubdivisionMarkHeightSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public MarkPosition As esriVertPosEnum
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public MarkPositionSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public MarkFrequency As esriScaleBarFrequency
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public MarkFrequencySpecified As Boolean
    End Class
    
    ''' <summary>
    ''' All three fields are reference types, so only those that are set appear in the XML. A reader
    ''' has to check each one for Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class QueryResult
        
        ''' <summary>
        ''' The base64Binary data type encodes the bytes as text. Every 3 bytes become 4 characters,
        ''' so a 300-byte payload becomes 400 characters.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")>  _
        Public MimeData() As Byte
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public URL As String
        
        ''' <summary>
        ''' The brackets let the field use the keyword Object as its name. Because the declared type
        ''' is Object, the serializer writes an xsi:type for the runtime value and can only write
        ''' runtime types it knows about. On read, content of a type it does not recognize comes
        ''' back as raw XML nodes rather than as a typed object.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [Object] As Object
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerHyperlink
        
        ''' <summary>
        ''' Location is left out when Nothing, so a hyperlink may arrive with only a URL.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Location As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public URL As String
    End Class
    
    ''' <summary>
    ''' The image can arrive either as inline bytes in ImageData or as a link in ImageURL. Each is
    ''' left out when Nothing, so readers should test both.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapImage
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")>  _
        Public ImageData() As Byte
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageURL As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Extent As Envelope
        
        ''' <summary>
        ''' XmlArray writes a VisibleLayerIDs wrapper, and XmlArrayItem names each entry Int. For
        ''' example, {0, 3} becomes
        ''' &lt;VisibleLayerIDs&gt;&lt;Int&gt;0&lt;/Int&gt;&lt;Int&gt;3&lt;/Int&gt;&lt;/VisibleLayerIDs&gt;.
        ''' A Nothing array omits the wrapper, while an empty array writes an empty wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public VisibleLayerIDs() As Integer
        
        ''' <summary>
        ''' This field has no Specified partner, so it is always written. An unset scale goes out as
        ''' 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public MapScale As Double
        
        ''' <summary>
        ''' Height, width and DPI are likewise always written, each defaulting to 0 when unset.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageHeight As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageWidth As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageDPI As Double
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class QueryResultOptions
        
        ''' <summary>
        ''' The enum has no Specified partner. It is always written and defaults to the enum member
        ''' whose value is zero.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Format As esriQueryResultFormat
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FormatProperties As PropertySet
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public GeoTransformation As GeoTransformation
    End Class
    
    ''' <summary>
    ''' A single find hit. The string value and field name are left out when Nothing, while the two
    ''' integer IDs are always written.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerFindResult
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Value As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LayerID As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FeatureID As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FieldName As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Shape As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Properties As PropertySet
    End Class
    
    ''' <summary>
    ''' Rows and relationships refer to each other: a row holds relationships, and each relationship
    ''' holds rows. The serializer therefore recurses as deep as the data nests.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerRow
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Properties As PropertySet
        
        ''' <summary>
        ''' Each array item is written as an element named MapServerRelationship. IsNullable false
        ''' means a Nothing entry produces no element, so the array read back can be shorter than
        ''' the one written.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Relationships() As MapServerRelationship
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerRelationship
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        ''' <summary>
        ''' Nested rows repeat the same structure. If one instance is reachable from itself through
        ''' these links, the serializer reports a circular reference and throws rather than looping
        ''' forever.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Rows() As MapServerRow
    End Class
    
    ''' <summary>
    ''' An identify hit has the same shape as a row but adds a layer ID and a shape, and it can hold
    ''' related rows through Relationships.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerIdentifyResult
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LayerID As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Properties As PropertySet
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Shape As Geometry
        
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
        Public Relationships() As MapServerRelationship
    End Class
    
    ''' <summary>
    ''' Patch is not MustInherit, so a plain Patch can also be written. The XmlInclude entries allow
    ''' an xsi:type that selects LinePatch or AreaPatch when a field is typed as Patch.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(LinePatch)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AreaPatch)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class Patch
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public PreserveAspectRatio As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public PreserveAspectRatioSpecified As Boolean
        
        ''' <summary>
        ''' Giving the field the same name as its type is allowed in Visual Basic. Inside this
        ''' class, the name Geometry refers to the field.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Geometry As Geometry
    End Class
    
    ''' <summary>
    ''' LinePatch and AreaPatch add no members. They differ only by type, which the serializer
    ''' records through the field they fill or through xsi:type.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class LinePatch
        Inherits Patch
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class AreaPatch
        Inherits Patch
    End Class
    
    ''' <summary>
    ''' LinePatch and AreaPatch are typed as the concrete subclasses here, so these elements need no
    ''' xsi:type. Width, Height and ImageDPI are always written.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerLegendPatch
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Width As Double
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Height As Double
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageDPI As Double
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LinePatch As LinePatch
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AreaPatch As AreaPatch
    End Class
    
    ''' <summary>
    ''' A heading with its list of legend classes. The array items are written as elements named
    ''' MapServerLegendClass.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerLegendGroup
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Heading As String
        
        ''' <summary>
        ''' Nothing entries in this array are skipped, not written as nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LegendClasses() As MapServerLegendClass
    End Class
    
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerLegendClass
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Label As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Description As String
        
        ''' <summary>
        ''' The symbol image is a nested ImageResult, left out when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public SymbolImage As ImageResult
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public TransparentColor As Color
    End Class
    
    ''' <summary>
    ''' Image bytes, an image URL, or both may be present. The size and DPI integers are always
    ''' written, even when no image is sent.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class ImageResult
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")>  _
        Public ImageData() As Byte
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageURL As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageHeight As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageWidth As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ImageDPI As Double
    End Class
    
    ''' <summary>
    ''' The top of the legend tree for one layer: the info holds groups, each group holds classes,
    ''' and each class holds an ImageResult. LayerID is always written.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MapServerLegendInfo
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LayerID As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        ''' <summary>
        ''' Each group is written as an element named MapServerLegendGroup inside a LegendGroups
        ''' wrapper. A Nothing array omits the wrapper entirely.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public LegendGroups() As MapServerLegendGroup
    End Class
End Namespace
