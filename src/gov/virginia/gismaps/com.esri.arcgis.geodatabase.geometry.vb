' Defines plain data classes that the .NET XmlSerializer maps to and from XML in a single schema
' namespace, so geodatabase schemas, record sets, spatial references, domains, colors, image
' settings, tile cache settings and geometries can be sent or received as XML documents. Most
' child elements are written unqualified, meaning they carry no namespace of their own. Fields
' typed as an abstract base (SpatialReference, Domain, Color, Point) hold a concrete subclass at
' run time, and the XmlInclude lists on the bases are what let the serializer write and read that
' subclass through an xsi:type attribute. Optional value-type members come in pairs with a Boolean
' "Specified" flag that decides whether the element is written at all.
Imports System.Xml.Serialization

Namespace gov.virginia.gismaps

    ''' <summary>
    ''' Holds a bag of key/value pairs, each kept as a PropertySetProperty inside the PropertyArray
    ''' wrapper element.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class PropertySet

        ''' <summary>
        ''' Serialized as a wrapper element with one child per entry; a Nothing array leaves out the
        ''' wrapper entirely, and IsNullable False means a Nothing entry inside the array is skipped
        ''' rather than written as a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public PropertyArray() As PropertySetProperty
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class PropertySetProperty

        ''' <summary>
        ''' Key is written as plain text; a Nothing key leaves its element out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Key As String

        ''' <summary>
        ''' Because the field is typed Object, the serializer adds xsi:type to record the runtime
        ''' type (for example Int32 or String) so reading gives back the same type; IsNullable True
        ''' makes a Nothing value appear as an empty element marked xsi:nil instead of vanishing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=True)> _
        Public Value As Object
    End Class

    ''' <summary>
    ''' Pairs a field schema with rows of data; Fields describes the columns and Records carries the
    ''' values.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class RecordSet

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Fields As Fields

        ''' <summary>
        ''' Each Record carries its own Values array; nothing in these classes checks that its
        ''' length matches FieldArray.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public Records() As Record
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class Fields

        ''' <summary>
        ''' One Field per column, wrapped in a FieldArray element; Nothing entries are dropped on
        ''' write.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public FieldArray() As Field
    End Class

    ''' <summary>
    ''' Describes one column. GeometryDef, Domain and RasterDef are reference fields that stay out
    ''' of the XML when left Nothing, so a field only writes the parts that were set.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class Field

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Name As String

        ''' <summary>
        ''' Brackets are needed because Type is a Visual Basic keyword; the element name is still
        ''' Type, and the enum value is written by its member name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public [Type] As esriFieldType

        ''' <summary>
        ''' IsNullable, Length, Precision and Scale have no Specified partner, so they are always
        ''' written, even as False or 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public IsNullable As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Length As Integer

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Precision As Integer

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Scale As Integer

        ''' <summary>
        ''' Written only when RequiredSpecified is True; setting Required alone, without the flag,
        ''' leaves the element out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Required As Boolean

        ''' <summary>
        ''' XmlIgnore keeps the flag itself off the wire; on reading, the serializer sets it to True
        ''' when a Required element is present and leaves it False when absent, which tells a
        ''' missing value apart from an explicit False.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public RequiredSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Editable As Boolean

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public EditableSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public DomainFixed As Boolean

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public DomainFixedSpecified As Boolean

        ''' <summary>
        ''' Set for a geometry column; left Nothing, no GeometryDef element is written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public GeometryDef As GeometryDef

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public AliasName As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ModelName As String

        ''' <summary>
        ''' Unlike PropertySetProperty.Value this Object has no IsNullable, so a Nothing default is
        ''' simply omitted; a set value gets xsi:type so its type survives the round trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public DefaultValue As Object

        ''' <summary>
        ''' Declared as the abstract Domain, so the instance must be a RangeDomain, CodedValueDomain
        ''' or BitMaskCodedValueDomain, and its xsi:type decides which class is built on reading.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Domain As Domain

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public RasterDef As RasterDef
    End Class

    ''' <summary>
    ''' Describes the shape column of a layer: geometry kind, whether Z and M values are carried,
    ''' the coordinate system, and up to three spatial grid sizes.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class GeometryDef

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public AvgNumPoints As Integer

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public GeometryType As esriGeometryType

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HasM As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HasZ As Boolean

        ''' <summary>
        ''' Holds a concrete subclass of the abstract SpatialReference; its xsi:type attribute on
        ''' the element tells the reader which of the three coordinate system classes to build.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SpatialReference As SpatialReference

        ''' <summary>
        ''' Each GridSize value is written only when its own Specified flag is True, so GridSize1
        ''' can be sent without GridSize0; a grid size of 0 with the flag set is still written as 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public GridSize0 As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public GridSize0Specified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public GridSize1 As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public GridSize1Specified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public GridSize2 As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public GridSize2Specified As Boolean
    End Class

    ''' <summary>
    ''' The three XmlInclude entries let any SpatialReference-typed field hold a
    ''' ProjectedCoordinateSystem, GeographicCoordinateSystem or UnknownCoordinateSystem; a new
    ''' subclass must be added here too, or the serializer throws InvalidOperationException when it
    ''' meets one. MustInherit prevents a bare SpatialReference, so every instance is one of the
    ''' subclasses.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(ProjectedCoordinateSystem)), _
     System.Xml.Serialization.XmlInclude(GetType(UnknownCoordinateSystem)), _
     System.Xml.Serialization.XmlInclude(GetType(GeographicCoordinateSystem)), _
    XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public MustInherit Class SpatialReference

        ''' <summary>
        ''' WKT is a reference type and needs no flag: Nothing omits it, any string is written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public WKT As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public XOrigin As Double

        ''' <summary>
        ''' Same pattern for every Double here: with XOrigin = 0 and XOriginSpecified False no
        ''' XOrigin element is written; reading &lt;XOrigin&gt;5&lt;/XOrigin&gt; sets XOrigin to 5
        ''' and XOriginSpecified to True, so code that sets an origin, scale or tolerance must also
        ''' set its flag.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public XOriginSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public YOrigin As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public YOriginSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public XYScale As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public XYScaleSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ZOrigin As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ZOriginSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ZScale As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ZScaleSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MOrigin As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public MOriginSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MScale As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public MScaleSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public XYTolerance As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public XYToleranceSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ZTolerance As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public ZToleranceSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MTolerance As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public MToleranceSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HighPrecision As Boolean

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public HighPrecisionSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public LeftLongitude As Double

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public LeftLongitudeSpecified As Boolean

        ''' <summary>
        ''' WKID follows the same Specified pattern; a WKID left at 0 with WKIDSpecified False is
        ''' never sent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public WKID As Integer

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public WKIDSpecified As Boolean
    End Class

    ''' <summary>
    ''' Adds no members; the class exists so the xsi:type name can mark the reference as geographic
    ''' while all data lives on the base.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class GeographicCoordinateSystem

        Inherits SpatialReference
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class ProjectedCoordinateSystem

        Inherits SpatialReference
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class UnknownCoordinateSystem

        Inherits SpatialReference
    End Class

    ''' <summary>
    ''' Base for column value rules with the name, field type, merge and split policies shared by
    ''' every kind; XmlInclude lets a Domain-typed field carry a range, coded-value or bitmask
    ''' coded-value subclass.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(CodedValueDomain)), _
     System.Xml.Serialization.XmlInclude(GetType(BitMaskCodedValueDomain)), _
    XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3"), _
     System.Xml.Serialization.XmlInclude(GetType(RangeDomain))> _
    Public MustInherit Class Domain

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public DomainName As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public FieldType As esriFieldType

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MergePolicy As esriMergePolicyType

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SplitPolicy As esriSplitPolicyType

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Description As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Owner As String
    End Class

    ''' <summary>
    ''' Limits a column to values between MinValue and MaxValue.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class RangeDomain

        Inherits Domain

        ''' <summary>
        ''' Both bounds are Object so they can match the column's type, each tagged with xsi:type; a
        ''' Nothing bound is omitted, and nothing here checks that MinValue is not above MaxValue.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MaxValue As Object

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MinValue As Object
    End Class

    ''' <summary>
    ''' Its own XmlInclude of BitMaskCodedValueDomain lets a field typed as CodedValueDomain also
    ''' accept the bitmask subclass.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(BitMaskCodedValueDomain)), _
    XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class CodedValueDomain

        Inherits Domain

        ''' <summary>
        ''' Each entry maps a code to a display name; entries set to Nothing are dropped when
        ''' written.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public CodedValues() As CodedValue
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class CodedValue

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Name As String

        ''' <summary>
        ''' Code is Object so numeric and string codes both round-trip through xsi:type; nothing
        ''' here enforces that codes are unique.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Code As Object
    End Class

    ''' <summary>
    ''' Inherits the CodedValues list unchanged; only the xsi:type name differs from a plain
    ''' coded-value domain.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class BitMaskCodedValueDomain

        Inherits CodedValueDomain
    End Class

    ''' <summary>
    ''' Describes a raster column; IsByRef is written only when IsByRefSpecified is True, and
    ''' SpatialReference again holds a concrete subclass.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class RasterDef

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Description As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public IsByRef As Boolean

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public IsByRefSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SpatialReference As SpatialReference
    End Class

    ''' <summary>
    ''' One row of a RecordSet, holding its cell values in order.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class Record

        ''' <summary>
        ''' The wrapper is named Values, but XmlArrayItemAttribute names each child Value; every
        ''' item carries xsi:type because the array is Object, and unlike the other arrays a Nothing
        ''' item is written as a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), _
         XmlArrayItemAttribute("Value", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Values() As Object
    End Class

    ''' <summary>
    ''' Chooses the output image format and how the image is returned; both are enums written by
    ''' member name.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class ImageType

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ImageFormat As esriImageFormat

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ImageReturnType As esriImageReturnType
    End Class

    ''' <summary>
    ''' Groups the format choice in ImageType with the size, resolution and transparency in
    ''' ImageDisplay; either may be Nothing and is then omitted.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class ImageDescription

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ImageType As ImageType

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ImageDisplay As ImageDisplay
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class ImageDisplay

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ImageHeight As Integer

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ImageWidth As Integer

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ImageDPI As Double

        ''' <summary>
        ''' Typed as the abstract Color, so the instance is one of the five color models and its
        ''' xsi:type names which; Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public TransparentColor As Color
    End Class

    ''' <summary>
    ''' Base for all color models, with the five XmlInclude entries making GrayColor, HsvColor,
    ''' RgbColor, CmykColor and HlsColor usable wherever a Color is declared.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(HlsColor)), _
     System.Xml.Serialization.XmlInclude(GetType(HsvColor)), _
     System.Xml.Serialization.XmlInclude(GetType(RgbColor)), _
    XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3"), _
     System.Xml.Serialization.XmlInclude(GetType(GrayColor)), _
     System.Xml.Serialization.XmlInclude(GetType(CmykColor))> _
    Public MustInherit Class Color

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public UseWindowsDithering As Boolean

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public UseWindowsDitheringSpecified As Boolean

        ''' <summary>
        ''' A Byte, so the range is 0 to 255; it is written only when AlphaValueSpecified is True,
        ''' otherwise the element is left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public AlphaValue As Byte

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public AlphaValueSpecified As Boolean
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class GrayColor

        Inherits Color

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public GrayLevel As Byte
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class HsvColor

        Inherits Color

        ''' <summary>
        ''' Hue is a Short while the other components are Bytes, so it can hold values past 255; the
        ''' same holds for HlsColor.Hue.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Hue As Short

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Saturation As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Value As Byte
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class RgbColor

        Inherits Color

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Red As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Green As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Blue As Byte
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class CmykColor

        Inherits Color

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Cyan As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Magenta As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Yellow As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Black As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Overprint As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public IsSpot As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SpotDescription As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SpotPercent As Short
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class HlsColor

        Inherits Color

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Hue As Short

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Lightness As Byte

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Saturation As Byte
    End Class

    ''' <summary>
    ''' Describes a cached tile scheme: the coordinate system, the tile origin point, tile size in
    ''' columns and rows, the DPI, and one LODInfo per level.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class TileCacheInfo

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SpatialReference As SpatialReference

        ''' <summary>
        ''' Point is MustInherit, so the origin must be a PointN or PointB instance, chosen through
        ''' xsi:type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public TileOrigin As Point

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public TileCols As Integer

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public TileRows As Integer

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public DPI As Integer

        ''' <summary>
        ''' Each level of detail is one LODInfo item inside the LODInfos wrapper; Nothing items are
        ''' skipped.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public LODInfos() As LODInfo
    End Class

    ''' <summary>
    ''' Abstract point type; the XmlInclude pair lets Point-typed members such as TileOrigin and the
    ''' triangle PointArrays hold either concrete point class.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(PointN)), _
     System.Xml.Serialization.XmlInclude(GetType(PointB)), _
    XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public MustInherit Class Point

        Inherits Geometry
    End Class

    ''' <summary>
    ''' Root of the geometry hierarchy; the long XmlInclude list registers every geometry class with
    ''' the serializer so a Geometry-typed value of any of them can be written and read back by
    ''' xsi:type. Unlike the other bases it is not MustInherit and has no members, so a bare
    ''' Geometry serializes as an empty element.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(MultiPatchN)), _
     System.Xml.Serialization.XmlInclude(GetType(PolygonB)), _
    XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3"), _
     System.Xml.Serialization.XmlInclude(GetType(CircularArc)), _
     System.Xml.Serialization.XmlInclude(GetType(MultiPatchB)), _
     System.Xml.Serialization.XmlInclude(GetType(MultiPatch)), _
     System.Xml.Serialization.XmlInclude(GetType(EnvelopeB)), _
     System.Xml.Serialization.XmlInclude(GetType(EnvelopeN)), _
     System.Xml.Serialization.XmlInclude(GetType(Envelope)), _
     System.Xml.Serialization.XmlInclude(GetType(PointB)), _
     System.Xml.Serialization.XmlInclude(GetType(PointN)), _
     System.Xml.Serialization.XmlInclude(GetType(Point)), _
     System.Xml.Serialization.XmlInclude(GetType(MultipointN)), _
     System.Xml.Serialization.XmlInclude(GetType(MultipointB)), _
     System.Xml.Serialization.XmlInclude(GetType(Multipoint)), _
     System.Xml.Serialization.XmlInclude(GetType(Line)), _
     System.Xml.Serialization.XmlInclude(GetType(Polygon)), _
     System.Xml.Serialization.XmlInclude(GetType(TriangleFan)), _
     System.Xml.Serialization.XmlInclude(GetType(EllipticArc)), _
     System.Xml.Serialization.XmlInclude(GetType(Segment)), _
     System.Xml.Serialization.XmlInclude(GetType(Ring)), _
     System.Xml.Serialization.XmlInclude(GetType(Path)), _
     System.Xml.Serialization.XmlInclude(GetType(PolygonN)), _
     System.Xml.Serialization.XmlInclude(GetType(BezierCurve)), _
     System.Xml.Serialization.XmlInclude(GetType(PolylineN)), _
     System.Xml.Serialization.XmlInclude(GetType(PolylineB)), _
     System.Xml.Serialization.XmlInclude(GetType(Polyline)), _
     System.Xml.Serialization.XmlInclude(GetType(Polycurve)), _
     System.Xml.Serialization.XmlInclude(GetType(Curve)), _
     System.Xml.Serialization.XmlInclude(GetType(TriangleStrip))> _
    Public Class Geometry
    End Class

    ''' <summary>
    ''' A triangle fan given by its points; how those points form triangles is not expressed in this
    ''' class.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class TriangleFan

        Inherits Geometry

        ''' <summary>
        ''' Items are typed as the abstract Point, so each carries xsi:type; TriangleStrip uses the
        ''' same layout.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public PointArray() As Point
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class TriangleStrip

        Inherits Geometry

        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), XmlArrayItem(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public PointArray() As Point
    End Class

    ''' <summary>
    ''' Abstract base for curve-like geometry; repeating the subclasses here lets a field declared
    ''' as Curve accept them, since the serializer checks includes on the declared type.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(BezierCurve)), _
     System.Xml.Serialization.XmlInclude(GetType(Path)), _
    XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3"), _
     System.Xml.Serialization.XmlInclude(GetType(Line)), _
     System.Xml.Serialization.XmlInclude(GetType(CircularArc)), _
     System.Xml.Serialization.XmlInclude(GetType(EllipticArc)), _
     System.Xml.Serialization.XmlInclude(GetType(Segment)), _
     System.Xml.Serialization.XmlInclude(GetType(Ring)), _
     System.Xml.Serialization.XmlInclude(GetType(PolygonB)), _
     System.Xml.Serialization.XmlInclude(GetType(PolygonN)), _
     System.Xml.Serialization.XmlInclude(GetType(Polygon)), _
     System.Xml.Serialization.XmlInclude(GetType(PolylineN)), _
     System.Xml.Serialization.XmlInclude(GetType(PolylineB)), _
     System.Xml.Serialization.XmlInclude(GetType(Polyline)), _
     System.Xml.Serialization.XmlInclude(GetType(Polycurve))> _
    Public MustInherit Class Curve

        Inherits Geometry
    End Class

    ''' <summary>
    ''' Abstract base for multi-part curves; its includes cover the polyline and polygon classes so
    ''' a Polycurve-typed field can carry any of them.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3"), System.Xml.Serialization.XmlInclude(GetType(Polygon)), _
     System.Xml.Serialization.XmlInclude(GetType(PolylineN)), _
     System.Xml.Serialization.XmlInclude(GetType(Polyline)), _
     System.Xml.Serialization.XmlInclude(GetType(PolygonB)), _
     System.Xml.Serialization.XmlInclude(GetType(PolygonN)), _
     System.Xml.Serialization.XmlInclude(GetType(PolylineB))> _
    Public MustInherit Class Polycurve

        Inherits Curve
    End Class

    ''' <summary>
    ''' Abstract polyline; the concrete forms are PolylineN and PolylineB, registered here for
    ''' Polyline-typed fields.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(PolylineN)), _
     System.Xml.Serialization.XmlInclude(GetType(PolylineB)), _
    XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public MustInherit Class Polyline

        Inherits Polycurve
    End Class

    ''' <summary>
    ''' Polyline whose shape is carried as raw bytes rather than as XML coordinates.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class PolylineB

        Inherits Polyline

        ''' <summary>
        ''' DataType base64Binary makes the byte array travel as base64 text inside the Bytes
        ''' element; Nothing leaves the element out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")> _
        Public Bytes() As Byte
    End Class

End Namespace
