' Plain data classes that XmlSerializer maps to and from the XML elements of a map service schema:
' font and binary symbols, layer and geometry result options, graphic and group elements with
' their frame parts, and a geographic transformation. None of them carries behavior. Each public
' field becomes one unqualified child element, written in declaration order after the fields of
' any base class. Abstract bases list their concrete subclasses through XmlInclude, so a field
' typed as the base is written and read back as the right subclass via xsi:type. Most value-type
' fields are paired with an ignored Specified flag that a caller must set to True before the value
' is sent at all.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace gov.virginia.gismaps
    
    ''' <summary>
    ''' Marker symbol described by one character of a font. The inherited fields are written first
    ''' and these follow in the order declared here, so moving a field changes the element sequence
    ''' on the wire.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class CharacterMarkerSymbol
        Inherits CartographicMarkerSymbol
        
        ''' <summary>
        ''' CharacterIndex has no Specified flag, so it is always written, even when left at 0. A
        ''' reader that finds no such element leaves it at 0, which cannot be told apart from an
        ''' explicit 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CharacterIndex As Integer
        
        ''' <summary>
        ''' A reference field: when it is Nothing the element is left out entirely rather than
        ''' written empty.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FontName As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FontItalic As Boolean
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML, and XmlSerializer uses it by the Specified
        ''' naming rule to decide whether FontItalic is written. With FontItalic = True but this
        ''' flag False, nothing is sent. On reading, the flag becomes True only if the element was
        ''' present, which is the only way to tell a sent False from a missing value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FontItalicSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FontUnderline As Boolean
        
        ''' <summary>
        ''' FontUnderline uses the same pairing as FontItalic: setting the underline without also
        ''' setting this flag to True drops it from the output.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FontUnderlineSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FontStrikethrough As Boolean
        
        ''' <summary>
        ''' FontStrikethrough is written only when this flag is True; a deserialized object has it
        ''' False when the element was missing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FontStrikethroughSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FontWeight As Integer
        
        ''' <summary>
        ''' When this flag is False, FontWeight is left out, so a weight of 0 is sent only if the
        ''' flag is set.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FontWeightSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FontCharset As Integer
        
        ''' <summary>
        ''' FontCharset is omitted unless this is True; on reading, it tells a charset of 0 apart
        ''' from no charset.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FontCharsetSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FontSizeHi As Integer
        
        ''' <summary>
        ''' FontSizeHi and FontSizeLo each have their own flag, so either can be sent without the
        ''' other. Nothing in this class combines the two values.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FontSizeHiSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FontSizeLo As Integer
        
        ''' <summary>
        ''' When this flag is False, FontSizeLo is left out even if it holds a nonzero number.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FontSizeLoSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Symbol whose content sits in the single Data field; it adds nothing else to the Symbol base.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class XMLBinarySymbol
        Inherits Symbol
        
        ''' <summary>
        ''' Left out when Nothing, in which case only the inherited Symbol fields appear in the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Data As XMLPersistedObject
    End Class
    
    ''' <summary>
    ''' Options that use DefaultValue: XmlSerializer skips a field whose value equals its declared
    ''' default. Each initializer repeats that default, so a new object, or one read from XML
    ''' without that element, starts at the value an omitted element stands for. Change the
    ''' attribute and the initializer together.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class LayerResultOptions
        
        ''' <summary>
        ''' Starts True, which matches the default, so it is not written. Setting it to False makes
        ''' the serializer write it as false.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.ComponentModel.DefaultValueAttribute(true)>  _
        Public IncludeGeometry As Boolean = true
        
        ''' <summary>
        ''' Nested geometry options. When this is Nothing the element is omitted and the object read
        ''' back has Nothing here, not a GeometryResultOptions holding defaults.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public GeometryResultOptions As GeometryResultOptions
        
        ''' <summary>
        ''' Starts False. Only a change to True puts this element into the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.ComponentModel.DefaultValueAttribute(false)>  _
        Public ReturnFieldNamesInResults As Boolean = false
        
        ''' <summary>
        ''' Starts True. It is written only after being set to False.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.ComponentModel.DefaultValueAttribute(true)>  _
        Public FormatValuesInResults As Boolean = true
    End Class
    
    ''' <summary>
    ''' Five optional geometry settings, each with a DefaultValue and a matching initializer. An
    ''' object left entirely at its defaults serializes to an element with no children.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class GeometryResultOptions
        
        ''' <summary>
        ''' Starts False. Setting it to True adds the element to the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.ComponentModel.DefaultValueAttribute(false)>  _
        Public DensifyGeometries As Boolean = false
        
        ''' <summary>
        ''' Starts at -1, the same number its DefaultValue names. An object read from XML that lacks
        ''' this element keeps the -1 from the initializer.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.ComponentModel.DefaultValueAttribute(-1)>  _
        Public MaximumSegmentLength As Double = -1
        
        ''' <summary>
        ''' Starts at 0. Because its DefaultValue is also 0, any nonzero value is what brings it
        ''' into the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.ComponentModel.DefaultValueAttribute(0)>  _
        Public MaximumDeviation As Double = 0
        
        ''' <summary>
        ''' Starts False and is written only once it becomes True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.ComponentModel.DefaultValueAttribute(false)>  _
        Public GeneralizeGeometries As Boolean = false
        
        ''' <summary>
        ''' Starts at 0 like its DefaultValue, so only a nonzero offset appears in the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
         System.ComponentModel.DefaultValueAttribute(0)>  _
        Public MaximumAllowableOffset As Double = 0
    End Class
    
    ''' <summary>
    ''' Abstract base for the drawable element kinds. The XmlInclude list names the eight concrete
    ''' classes a GraphicElement field or array item may hold, and each is written with an xsi:type
    ''' naming its class. A new subclass that is not listed on this class and on Element makes
    ''' XmlSerializer throw when it meets one.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(CircleElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ParagraphTextElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TextElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EllipseElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MarkerElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LineElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PolygonElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RectangleElement)),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public MustInherit Class GraphicElement
        Inherits Element
    End Class
    
    ''' <summary>
    ''' Root of both the graphic kinds and GroupElement; it lists ten types, including
    ''' GraphicElement itself. Because Element and GraphicElement are both MustInherit, every
    ''' instance is one of the eight concrete graphic classes or a GroupElement.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(MarkerElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ParagraphTextElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TextElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EllipseElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GroupElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LineElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PolygonElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RectangleElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CircleElement)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GraphicElement)),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public MustInherit Class Element
    End Class
    
    ''' <summary>
    ''' Container for other elements. It inherits Element directly, not GraphicElement, so a
    ''' GroupElement can never be an item of another group's Elements array. Its remaining fields
    ''' describe the group's frame and settings.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class GroupElement
        Inherits Element
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        ''' <summary>
        ''' Flags like this one follow the Specified rule: AutoTransform is written only when it is
        ''' True, and it is True after reading only if the element was there.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        ''' <summary>
        ''' ReferenceScale of 0 and an absent ReferenceScale look the same in the field; this flag
        ''' is what separates them.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        ''' <summary>
        ''' Written as a wrapper element holding one child per item. Because the item type is
        ''' abstract, each child carries xsi:type: a group holding a LineElement and a TextElement
        ''' produces two children typed LineElement and TextElement. A Nothing array leaves the
        ''' wrapper out.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false),  _
         System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Elements() As GraphicElement
        
        ''' <summary>
        ''' Typed as the general Geometry, so whatever concrete geometry is assigned is what gets
        ''' written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Rectangle As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        ''' <summary>
        ''' Locked is omitted unless this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FixedAspectRatio As Boolean
        
        ''' <summary>
        ''' FixedAspectRatio is omitted unless this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FixedAspectRatioSpecified As Boolean
        
        ''' <summary>
        ''' Border is abstract and lists only SymbolBorder as a subclass, so SymbolBorder is the
        ''' only kind of border this field can carry through serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Border As Border
        
        ''' <summary>
        ''' Background lists only SymbolBackground, so that is the only kind this field can
        ''' round-trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Background As Background
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public DraftMode As Boolean
        
        ''' <summary>
        ''' DraftMode reaches the XML only when this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public DraftModeSpecified As Boolean
        
        ''' <summary>
        ''' Shadow lists only SymbolShadow, so that is the only kind this field can round-trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Shadow As Shadow
    End Class
    
    ''' <summary>
    ''' Abstract frame border whose single known subclass is SymbolBorder. Any other subclass would
    ''' also need its own XmlInclude here.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(SymbolBorder)),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public MustInherit Class Border
    End Class
    
    ''' <summary>
    ''' Border drawn with a line symbol. None of its four fields has a Specified flag or a default,
    ''' so every one is written whenever a border is set, zeros included; Symbol is the exception
    ''' and is skipped when Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class SymbolBorder
        Inherits Border
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public HorizontalGap As Double
        
        ''' <summary>
        ''' CornerRounding is a Short, so it holds -32768 to 32767. Because Option Strict Off lets
        ''' an Integer be assigned here without a cast, its range is not checked at compile time.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CornerRounding As Short
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public VerticalGap As Double
        
        ''' <summary>
        ''' The line symbol that draws the border; it is skipped when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As LineSymbol
    End Class
    
    ''' <summary>
    ''' Abstract frame background whose single known subclass is SymbolBackground.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(SymbolBackground)),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public MustInherit Class Background
    End Class
    
    ''' <summary>
    ''' Same gap and rounding layout as SymbolBorder, but it fills the frame with a FillSymbol
    ''' instead of stroking it with a LineSymbol. All of these fields except Symbol are always
    ''' written.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class SymbolBackground
        Inherits Background
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public HorizontalGap As Double
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CornerRounding As Short
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public VerticalGap As Double
        
        ''' <summary>
        ''' Fill used for the background. It is left out when Nothing, while the gaps and rounding
        ''' are still sent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As FillSymbol
    End Class
    
    ''' <summary>
    ''' Abstract frame shadow whose single known subclass is SymbolShadow.
    ''' </summary>
    <System.Xml.Serialization.XmlIncludeAttribute(GetType(SymbolShadow)),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public MustInherit Class Shadow
    End Class
    
    ''' <summary>
    ''' Shadow drawn with a line symbol and moved by two offsets. Here Symbol comes first in the
    ''' element order, unlike in SymbolBorder and SymbolBackground.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class SymbolShadow
        Inherits Shadow
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As LineSymbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public CornerRounding As Short
        
        ''' <summary>
        ''' HorizontalOffset and VerticalOffset have no Specified flag, so both are written even
        ''' when 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public HorizontalOffset As Double
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public VerticalOffset As Double
    End Class
    
    ''' <summary>
    ''' Circle given by a bounding Rectangle. It has the same fields, in the same order, as
    ''' RectangleElement and EllipseElement. Since XmlSerializer writes fields in declaration order,
    ''' keep the order as it is even where another class declares the same set differently.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class CircleElement
        Inherits GraphicElement
        
        ''' <summary>
        ''' Bounding geometry of the circle; when Nothing, the element is left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Rectangle As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        ''' <summary>
        ''' With this False, Locked is not written, whatever its value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FixedAspectRatio As Boolean
        
        ''' <summary>
        ''' With this False, FixedAspectRatio is not written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FixedAspectRatioSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        ''' <summary>
        ''' AutoTransform is sent only if this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        ''' <summary>
        ''' ReferenceScale is sent only if this flag is True, which keeps a scale of 0 distinct from
        ''' no scale.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        ''' <summary>
        ''' Declared as the base Symbol, so a derived symbol assigned here is told apart on the wire
        ''' by xsi:type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As Symbol
    End Class
    
    ''' <summary>
    ''' Rectangle element with the same field set and order as CircleElement; only the element type
    ''' name differs.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class RectangleElement
        Inherits GraphicElement
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Rectangle As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FixedAspectRatio As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FixedAspectRatioSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        ''' <summary>
        ''' ReferenceScale for the rectangle is written only when this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As Symbol
    End Class
    
    ''' <summary>
    ''' Polygon element. It declares Name, Type and the other shared fields before its geometry, a
    ''' different order from the circle and rectangle classes, so its XML sequence differs as well.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class PolygonElement
        Inherits GraphicElement
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As Symbol
        
        ''' <summary>
        ''' Outline of the polygon as a Geometry; it is omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Polygon As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FixedAspectRatio As Boolean
        
        ''' <summary>
        ''' FixedAspectRatio for the polygon is omitted unless this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FixedAspectRatioSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Line element with the same layout as PolygonElement, except that the geometry field is named
    ''' Line.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class LineElement
        Inherits GraphicElement
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As Symbol
        
        ''' <summary>
        ''' Path of the line as a Geometry; it is omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Line As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FixedAspectRatio As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FixedAspectRatioSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Marker placed at a single Point. Unlike the other graphic kinds it has no FixedAspectRatio
    ''' pair, so no such element is ever written for markers.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class MarkerElement
        Inherits GraphicElement
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As Symbol
        
        ''' <summary>
        ''' Location of the marker; it is left out when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Point As Point
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        ''' <summary>
        ''' Locked for a marker is written only when this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Ellipse given by a bounding Rectangle, with the same field set and order as CircleElement
    ''' and RectangleElement.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class EllipseElement
        Inherits GraphicElement
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Rectangle As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FixedAspectRatio As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public FixedAspectRatioSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        ''' <summary>
        ''' ReferenceScale for the ellipse is written only when this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As Symbol
    End Class
    
    ''' <summary>
    ''' Single text element. Its Scale is a Boolean, while ParagraphTextElement declares Scale as a
    ''' Double, so code that handles both cannot treat that field as one type.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class TextElement
        Inherits GraphicElement
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        ''' <summary>
        ''' Text content; it is omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Text As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Scale As Boolean
        
        ''' <summary>
        ''' Scale, a Boolean here, is written only when this flag is True; after reading, False here
        ''' means the element was missing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ScaleSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As Symbol
        
        ''' <summary>
        ''' Geometry that places the text; it is omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public TextGeometry As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Text laid out in a frame with optional columns and margin. It carries its own FrameBorder,
    ''' FrameBackground and FrameShadow, each limited to the single subclass its abstract type
    ''' lists.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class ParagraphTextElement
        Inherits GraphicElement
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Name As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Type As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public AutoTransform As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public AutoTransformSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ReferenceScale As Double
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ReferenceScaleSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Text As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Scale As Double
        
        ''' <summary>
        ''' Scale, a Double here, is written only when this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ScaleSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Symbol As Symbol
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public TextGeometry As Geometry
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Locked As Boolean
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public LockedSpecified As Boolean
        
        ''' <summary>
        ''' Only SymbolBorder is known for Border, so only that kind of frame border can be
        ''' serialized here; Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FrameBorder As Border
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FrameBackground As Background
        
        ''' <summary>
        ''' Only SymbolShadow is known for Shadow; Nothing leaves the frame shadow out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public FrameShadow As Shadow
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ColumnGap As Double
        
        ''' <summary>
        ''' ColumnGap is written only with this flag set, so a gap of 0 is sent only on purpose.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ColumnGapSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public ColumnCount As Integer
        
        ''' <summary>
        ''' ColumnCount is written only when this flag is True. A reader that sees it False should
        ''' treat ColumnCount as not given, not as 0 columns.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public ColumnCountSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public Margin As Double
        
        ''' <summary>
        ''' Margin is sent only when this flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public MarginSpecified As Boolean
    End Class
    
    ''' <summary>
    ''' Geographic transformation identified by WKT text, by a WKID number, or by both. Each part is
    ''' optional on its own: WKT is dropped when Nothing, and WKID is dropped unless WKIDSpecified
    ''' is True.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")>  _
    Public Class GeoTransformation
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public WKT As String
        
        ''' <summary>
        ''' Because WKID is an Integer, 0 is a real value once the flag is set. With the flag False,
        ''' no WKID is written whatever the field holds.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public WKID As Integer
        
        ''' <summary>
        ''' Set to True together with WKID to send it. After reading, True means the element was
        ''' present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public WKIDSpecified As Boolean
    End Class
End Namespace
