' Defines plain data classes that XmlSerializer maps to and from elements in the ArcGIS 9.3 schema
' namespace. They cover a map service's description, its default drawing settings, per-layer
' drawing options and a family of symbol types. The classes hold only public fields, and their
' only behaviour is three constructors that seed scale and spacing defaults. Abstract bases such
' as MapArea, Symbol, FillSymbol, LineSymbol and MarkerSymbol register their subtypes through
' XmlInclude, so a field typed as the base can carry any of them, tagged with xsi:type in the XML.
' Optional value elements are controlled by companion Specified flags, and DefaultValue attributes
' let the serializer drop elements that hold the default.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace gov.virginia.gismaps

''' <summary>
''' Top-level record of a map service. Each field becomes a child element, and a reference field
''' left as Nothing is omitted from the output rather than written as an empty or nil element.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace := "http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class MapServerInfo
    
    ''' <summary>
    ''' Qualified form puts each child element in the type's schema namespace, so a reader matching
    ''' unqualified names will not find them. The same setting is used on the fields throughout.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Name As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Description As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FullExtent As Envelope
    
    ''' <summary>
    ''' This is written as a separate element from FullExtent. Both share the Envelope type, so a
    ''' change to Envelope changes the shape of both elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Extent As Envelope
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SpatialReference As SpatialReference
    
    ''' <summary>
    ''' XmlArray writes a wrapper element named MapLayerInfos with one item element per entry.
    ''' IsNullable false means a Nothing entry is skipped instead of written with xsi:nil. A Nothing
    ''' array omits the wrapper entirely, while an empty array writes an empty wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified, IsNullable:=false)>  _
    Public MapLayerInfos() As MapLayerInfo
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public BackgroundColor As Color
    
    ''' <summary>
    ''' Each bookmark item is a MapServerBookmark element, so it carries the inherited Extent
    ''' followed by its own Name, because the serializer writes base-class fields before derived
    ''' ones.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified, IsNullable:=false)>  _
    Public Bookmarks() As MapServerBookmark
    
    ''' <summary>
    ''' The MapDescription below holds the polymorphic MapArea field, so the default view can arrive
    ''' as any registered MapArea subtype.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public DefaultMapDescription As MapDescription
    
    ''' <summary>
    ''' Enum fields are value types with no Specified companion, so they are always written, using
    ''' the enum member name. A name the enum does not define makes deserialization throw.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Units As esriUnits
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SupportedImageReturnTypes As esriImageReturnType
    
    ''' <summary>
    ''' FillSymbol is abstract, so a value here must be one of the subtypes registered on
    ''' FillSymbol. It is written with an xsi:type naming that subtype.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public BackgroundSymbol As FillSymbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public CopyrightText As String
End Class

''' <summary>
''' Abstract base that is never written on its own. XmlInclude registers the five subtypes so a
''' MapArea-typed field can hold any of them, with the concrete class named by xsi:type when written
''' and chosen from it when read. Serializing a subtype that is missing from this list through a
''' base-typed field throws.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(CenterAndScale)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(MapExtent)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(CenterAndSize)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(FeatureExtent)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(MapServerBookmark)),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public MustInherit Class MapArea
    
    ''' <summary>
    ''' Every subtype inherits this Extent and writes it before its own fields. MapExtent adds
    ''' nothing, so it is just this envelope under a different type tag.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Extent As Envelope
End Class

''' <summary>
''' As a MapArea subtype, a bookmark can stand wherever a MapArea is expected, as well as appear in
''' MapServerInfo.Bookmarks.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class MapServerBookmark
    Inherits MapArea
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Name As String
End Class

''' <summary>
''' Center, Height and Width are always written because they are plain values without Specified
''' flags. A zero Height or Width is therefore sent as 0 rather than left out.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class CenterAndSize
    Inherits MapArea
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Center As [Point]
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Height As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Width As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Units As String
End Class

''' <summary>
''' The device-coordinate and DPI fields are optional. Each one is written only when its Specified
''' flag is True; Center and Scale have no flag and are always written.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class CenterAndScale
    Inherits MapArea
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Center As [Point]
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Scale As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public DPI As Double
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML. The serializer writes DPI only when this
    ''' flag is True and sets it to True when it reads a DPI element. After reading, a False flag
    ''' therefore means the element was absent and DPI holds 0.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public DPISpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public DevBottom As Integer
    
    ''' <summary>
    ''' For example, DevBottom = 0 with DevBottomSpecified False produces no element, while the same
    ''' 0 with the flag True writes a DevBottom element containing 0.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public DevBottomSpecified As Boolean
    
    ''' <summary>
    ''' The four Dev fields are independent, each with its own flag. Setting only the DevLeft and
    ''' DevRight flags writes just those two elements.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public DevLeft As Integer
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public DevLeftSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public DevTop As Integer
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public DevTopSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public DevRight As Integer
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public DevRightSpecified As Boolean
End Class

''' <summary>
''' MapExtent carries only the inherited Extent; its distinct xsi:type is what tells a reader the
''' area is given as a plain envelope.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class MapExtent
    Inherits MapArea
End Class

''' <summary>
''' Describes how a map is to be drawn. It pairs the polymorphic MapArea with per-layer settings and
''' always-written values such as Rotation.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class MapDescription
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Name As String
    
    ''' <summary>
    ''' The field shares its name with its abstract type. The element is named MapArea, and its
    ''' xsi:type attribute decides which subtype is created on reading.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public MapArea As MapArea
    
    ''' <summary>
    ''' The wrapper is named LayerDescriptions, and each non-Nothing entry becomes a
    ''' LayerDescription item element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified, IsNullable:=false)>  _
    Public LayerDescriptions() As LayerDescription
    
    ''' <summary>
    ''' Rotation has no Specified flag, so it is always written, as 0 when never set.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Rotation As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SpatialReference As SpatialReference
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public TransparentColor As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SelectionColor As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public BackgroundSymbol As FillSymbol
    
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified, IsNullable:=false)>  _
    Public CustomGraphics() As GraphicElement
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public GeoTransformation As GeoTransformation
End Class

''' <summary>
''' Per-layer drawing options keyed by LayerID. None of the Boolean or numeric fields here has a
''' Specified flag, so each is always written, with False or 0 when not set.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class LayerDescription
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public LayerID As Integer
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Visible As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public ShowLabels As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public ScaleSymbols As Boolean
    
    ''' <summary>
    ''' Each integer is written as an item element named Int inside a SelectionFeatures wrapper. For
    ''' example, {3, 7} becomes two Int elements holding 3 and 7.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Qualified, IsNullable:=false)>  _
    Public SelectionFeatures() As Integer
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SelectionColor As Color
    
    ''' <summary>
    ''' Typed as the abstract Symbol, so any registered symbol subtype can appear here, identified
    ''' by xsi:type.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SelectionSymbol As Symbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SetSelectionSymbol As Boolean
    
    ''' <summary>
    ''' SelectionBufferDistance is a plain Double, so it is always written and defaults to 0.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SelectionBufferDistance As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public ShowSelectionBuffer As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public DefinitionExpression As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SourceID As String
    
    ''' <summary>
    ''' This field is narrower than SelectionSymbol: only FillSymbol subtypes fit here.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public SelectionBufferSymbol As FillSymbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public LayerResultOptions As LayerResultOptions
End Class

''' <summary>
''' Root of the symbol hierarchy, with no fields of its own. It registers the concrete symbol
''' classes and the intermediate abstract bases, so a Symbol-typed field such as
''' TextSymbol.FillSymbol or LayerDescription.SelectionSymbol can carry any of them, tagged by
''' xsi:type.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(SimpleLineSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(XMLBinaryFillSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(PictureFillSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(MarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(XMLBinarySymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(CharacterMarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(PictureMarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(CartographicMarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(SimpleMarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(LineSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(SimpleFillSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(FillSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(TextSymbol)),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public MustInherit Class Symbol
End Class

''' <summary>
''' Text styling with many always-written values and a block of optional font settings. The
''' constructor below keeps two fields in step with their declared defaults.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class TextSymbol
    Inherits Symbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Color As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public BreakCharIndex As Integer
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public VerticalAlignment As esriTextVerticalAlignment
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public HorizontalAlignment As esriTextHorizontalAlignment
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Clip As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public RightToLeft As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Angle As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public XOffset As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public YOffset As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public ShadowColor As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public ShadowXOffset As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public ShadowYOffset As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public TextPosition As esriTextPosition
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public TextCase As esriTextCase
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public CharacterSpacing As Double
    
    ''' <summary>
    ''' DefaultValue(100) makes the serializer leave the element out when the value is 100. The
    ''' constructor sets the field to 100, so an absent element reads back as 100 rather than 0, and
    ''' the two numbers must stay equal. A new TextSymbol writes no CharacterWidth element; setting
    ''' it to 90 writes one containing 90.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     DefaultValueAttribute(100)>  _
    Public CharacterWidth As Double
    
    ''' <summary>
    ''' Follows the same default rule as CharacterWidth, with the constructor setting 100 to match.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     DefaultValueAttribute(100)>  _
    Public WordSpacing As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Kerning As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Leading As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public TextDirection As esriTextDirection
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FlipAngle As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public TypeSetting As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public TextPathClass As String
    
    ''' <summary>
    ''' The field is named like the FillSymbol class but typed as Symbol, so any registered symbol
    ''' subtype is accepted here, not only fill symbols.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FillSymbol As Symbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Text As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Size As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public MaskStyle As esriMaskStyle
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public MaskSize As Double
    
    ''' <summary>
    ''' MaskSymbol is also typed as the abstract Symbol and is omitted when Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public MaskSymbol As Symbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FontName As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FontItalic As Boolean
    
    ''' <summary>
    ''' Each Font value that follows is paired with its own Specified flag. A new TextSymbol has
    ''' every flag False, so none of these font elements is written until the caller sets the
    ''' matching flag. FontName, being a reference, is written whenever it is not Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public FontItalicSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FontUnderline As Boolean
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public FontUnderlineSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FontStrikethrough As Boolean
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public FontStrikethroughSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FontWeight As Integer
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public FontWeightSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FontCharset As Integer
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public FontCharsetSpecified As Boolean
    
    ''' <summary>
    ''' FontSizeHi and FontSizeLo are gated separately, so either one can be sent without the other.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FontSizeHi As Integer
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public FontSizeHiSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FontSizeLo As Integer
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public FontSizeLoSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public TextParserClass As String
    
    ''' <summary>
    ''' Seeds the two fields that carry DefaultValue(100). XmlSerializer creates the object through
    ''' this parameterless constructor before reading, so elements missing from the input leave
    ''' these fields at 100.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.CharacterWidth = 100
        Me.WordSpacing = 100
    End Sub
End Class

''' <summary>
''' Registers the three concrete fill types. A FillSymbol-typed field, such as
''' MapServerInfo.BackgroundSymbol, can hold any of them.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(PictureFillSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(SimpleFillSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(XMLBinaryFillSymbol)),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public MustInherit Class FillSymbol
    Inherits Symbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Color As Color
    
    ''' <summary>
    ''' LineSymbol is abstract, and its only registered subtype is SimpleLineSymbol, so that is the
    ''' outline type this model can write.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Outline As LineSymbol
End Class

''' <summary>
''' Shared base for line symbols. Its Color and Width are written before any subtype fields.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(SimpleLineSymbol)),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public MustInherit Class LineSymbol
    Inherits Symbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Color As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Width As Double
End Class

''' <summary>
''' Adds only the line style enum, so the element order is Color, Width, then Style.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class SimpleLineSymbol
    Inherits LineSymbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Style As esriSimpleLineStyle
End Class

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class SimpleFillSymbol
    Inherits FillSymbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Style As esriSimpleFillStyle
End Class

''' <summary>
''' Many optional placement values are gated by Specified flags. XScale and YScale instead rely on
''' DefaultValue together with constructor initialisation.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class PictureFillSymbol
    Inherits FillSymbol
    
    ''' <summary>
    ''' DataType base64Binary makes the byte array travel as base64 text inside the element. A
    ''' Nothing array omits the element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified, DataType:="base64Binary")>  _
    Public Picture() As Byte
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public BgColor As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FgColor As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public BitmapTransColor As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public XSeparation As Double
    
    ''' <summary>
    ''' The separation, offset, angle and swap fields below are written only when their flag is
    ''' True. A zero separation, for example, is sent only if XSeparationSpecified is set.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public XSeparationSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public YSeparation As Double
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public YSeparationSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Swap1BitColor As Boolean
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Swap1BitColorSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Angle As Double
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public AngleSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public XOffset As Double
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public XOffsetSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public YOffset As Double
    
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public YOffsetSpecified As Boolean
    
    ''' <summary>
    ''' XScale is omitted when it equals 1. The constructor sets 1 so a missing element reads back
    ''' as 1, and the constructor value must match the attribute.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     DefaultValueAttribute(1)>  _
    Public XScale As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     DefaultValueAttribute(1)>  _
    Public YScale As Double
    
    ''' <summary>
    ''' Sets both scales to their declared default of 1 before the serializer fills in any elements
    ''' it finds.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.XScale = 1
        Me.YScale = 1
    End Sub
End Class

''' <summary>
''' Instead of typed fields, this fill symbol carries an opaque payload wrapped in
''' XMLPersistedObject.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class XMLBinaryFillSymbol
    Inherits FillSymbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Data As XMLPersistedObject
End Class

''' <summary>
''' A single base64 byte container, used here only by XMLBinaryFillSymbol.Data.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class XMLPersistedObject
    
    ''' <summary>
    ''' Written as base64 text, and omitted when Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified, DataType:="base64Binary")>  _
    Public Bytes() As Byte
End Class

''' <summary>
''' Abstract base for point markers. Angle, Color, Size and the offsets are always written, before
''' any subtype fields.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(CharacterMarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(PictureMarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(CartographicMarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(SimpleMarkerSymbol)),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public MustInherit Class MarkerSymbol
    Inherits Symbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Angle As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Color As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Size As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public XOffset As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public YOffset As Double
End Class

''' <summary>
''' In this class Outline is a Boolean, unlike FillSymbol.Outline, which is a LineSymbol. Code that
''' handles both symbol kinds must not treat the two fields alike.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class SimpleMarkerSymbol
    Inherits MarkerSymbol
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Outline As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public OutlineSize As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public OutlineColor As Color
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Style As esriSimpleMarkerStyle
End Class

''' <summary>
''' This abstract middle layer adds the scale pair. Its two registered subtypes inherit both the
''' marker fields and these scales.
''' </summary>
<System.Xml.Serialization.XmlIncludeAttribute(GetType(PictureMarkerSymbol)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(CharacterMarkerSymbol)),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public MustInherit Class CartographicMarkerSymbol
    Inherits MarkerSymbol
    
    ''' <summary>
    ''' XScale is omitted when it equals 1 and reads back as 1 when absent, because the constructor
    ''' below seeds the same value.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     DefaultValueAttribute(1)>  _
    Public XScale As Double
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified),  _
     DefaultValueAttribute(1)>  _
    Public YScale As Double
    
    ''' <summary>
    ''' PictureMarkerSymbol declares no constructor of its own, so its implicit constructor calls
    ''' this one and also starts with both scales at 1.
    ''' </summary>
    Public Sub New()
        MyBase.New
        Me.XScale = 1
        Me.YScale = 1
    End Sub
End Class

''' <summary>
''' Element order on output is the MarkerSymbol fields, then XScale and YScale, then the fields
''' declared here. Reordering these fields can change the element order a reader sees.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
Public Class PictureMarkerSymbol
    Inherits CartographicMarkerSymbol

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public BgColor As Color

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public BitmapTransColor As Color

    ''' <summary>
    ''' The picture bytes travel as base64 text and are omitted when Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified, DataType:="base64Binary")>  _
    Public Picture() As Byte

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public FgColor As Color

    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Qualified)>  _
    Public Swap1BitColor As Boolean

    ''' <summary>
    ''' Swap1BitColor is written only when this flag is True. It is the one optional element in this
    ''' class, and deserialization sets the flag when the element is present.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Swap1BitColorSpecified As Boolean
End Class
End Namespace
