Imports System.Xml.Serialization

' The ArcGIS 9.3 SOAP types that the proxy names and the other files of this folder lack.
' Only EnvelopeN carries data on the two calls the program makes (GetServerInfo, ExportMapImage);
' the other classes take their place in the XmlInclude lists, and each enum has the one member
' (value 0) that a default value is written as.
Namespace gov.virginia.gismaps

    ''' <summary>
    ''' XmlInclude lets XmlSerializer map an element declared as Envelope to EnvelopeN or EnvelopeB
    ''' by its xsi:type. A derived type missing from this list can't be read or written through this
    ''' base.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(EnvelopeN)), _
     System.Xml.Serialization.XmlInclude(GetType(EnvelopeB)), _
     XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public MustInherit Class Envelope
        Inherits Geometry
    End Class

    ''' <summary>
    ''' The XmlType namespace must match the one in the xsi:type value, or the element won't resolve
    ''' to this class.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class EnvelopeN
        Inherits Envelope
        ''' <summary>
        ''' XmlSerializer writes these fields in declaration order. Unqualified puts each child
        ''' element in no namespace rather than in the type's namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public XMin As Double
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public YMin As Double
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public XMax As Double
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public YMax As Double
        ''' <summary>
        ''' This is Nothing when the reply has no such element, and XmlSerializer then leaves the
        ''' element out when writing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SpatialReference As SpatialReference
    End Class

    ''' <summary>
    ''' EnvelopeB has no fields, so XmlSerializer skips its child elements on reading and the object
    ''' records only its type.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class EnvelopeB
        Inherits Envelope
    End Class

    ''' <summary>
    ''' Like EnvelopeB, this is empty, so any coordinates inside a PointN element are dropped when
    ''' read.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class PointN
        Inherits Point
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class PointB
        Inherits Point
    End Class

    ''' <summary>
    ''' This follows the Envelope pattern: an abstract base whose two listed subclasses are what
    ''' XmlSerializer can put in its place.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(MultipointN)), _
     System.Xml.Serialization.XmlInclude(GetType(MultipointB)), _
     XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public MustInherit Class Multipoint
        Inherits Geometry
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class MultipointN
        Inherits Multipoint
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class MultipointB
        Inherits Multipoint
    End Class

    ''' <summary>
    ''' Polygon inherits Polycurve rather than Geometry, so it takes part wherever Polycurve's
    ''' XmlInclude lists allow.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(PolygonN)), _
     System.Xml.Serialization.XmlInclude(GetType(PolygonB)), _
     XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public MustInherit Class Polygon
        Inherits Polycurve
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class PolygonN
        Inherits Polygon
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class PolygonB
        Inherits Polygon
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class PolylineN
        Inherits Polyline
    End Class

    ''' <summary>
    ''' Path and Ring both inherit Curve directly and declare no XmlInclude of their own.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class Path
        Inherits Curve
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class Ring
        Inherits Curve
    End Class

    ''' <summary>
    ''' Four segment kinds are listed here. A segment element whose xsi:type names any other type
    ''' fails to deserialize.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(Line)), _
     System.Xml.Serialization.XmlInclude(GetType(CircularArc)), _
     System.Xml.Serialization.XmlInclude(GetType(EllipticArc)), _
     System.Xml.Serialization.XmlInclude(GetType(BezierCurve)), _
     XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public MustInherit Class Segment
        Inherits Curve
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class Line
        Inherits Segment
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class CircularArc
        Inherits Segment
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class EllipticArc
        Inherits Segment
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class BezierCurve
        Inherits Segment
    End Class

    ''' <summary>
    ''' MultiPatch uses the same N and B pair as Envelope and Multipoint.
    ''' </summary>
    <System.Xml.Serialization.XmlInclude(GetType(MultiPatchN)), _
     System.Xml.Serialization.XmlInclude(GetType(MultiPatchB)), _
     XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public MustInherit Class MultiPatch
        Inherits Geometry
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class MultiPatchN
        Inherits MultiPatch
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class MultiPatchB
        Inherits MultiPatch
    End Class

    ''' <summary>
    ''' FeatureExtent inherits MapArea and adds nothing, so it keeps none of its own element content
    ''' when read.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class FeatureExtent
        Inherits MapArea
    End Class

    ''' <summary>
    ''' QueryFilter and the classes after it, through SQLSyntaxInfo, have no base type and no
    ''' fields, so reading one gives an empty object.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class QueryFilter
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class FIDSet
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class TileImageInfo
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class CacheControlInfo
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class CacheDescriptionInfo
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class MapLayerInfo
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class LODInfo
    End Class

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Class SQLSyntaxInfo
    End Class

    ''' <summary>
    ''' Enums are written and read by member name. A reply that holds any other name for this type
    ''' makes deserialization throw.
    ''' </summary>
    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriFieldType
        esriFieldTypeSmallInteger
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriFindOption
        ''' <summary>
        ''' This is the only name esriFindOption can take, so every find option written is
        ''' esriFindAllLayers.
        ''' </summary>
        esriFindAllLayers
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriGeometryType
        esriGeometryNull
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriIdentifyOption
        esriIdentifyTopmost
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriImageFormat
        ''' <summary>
        ''' esriImageJPG is the single member, so an image format left unset still serializes as
        ''' this name.
        ''' </summary>
        esriImageJPG
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriImageReturnType
        ''' <summary>
        ''' The one return type accepted. A reply that names another return type can't be read into
        ''' this enum.
        ''' </summary>
        esriImageReturnMimeData
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriMaskStyle
        esriMSNone
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriMergePolicyType
        esriMPTSumValues
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriNumericAlignmentEnum
        esriAlignRight
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriQueryResultFormat
        esriQueryResultRecordSetAsObject
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriRoundingOptionEnum
        esriRoundNumberOfDecimals
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriScaleBarFrequency
        ''' <summary>
        ''' Each scale bar enum here, like this one, accepts exactly one name on reading.
        ''' </summary>
        esriScaleBarNone
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriScaleBarPos
        esriScaleBarAbove
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriScaleBarResizeHint
        esriScaleBarFixed
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriSimpleFillStyle
        esriSFSSolid
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriSimpleLineStyle
        ''' <summary>
        ''' esriSLSSolid is the value 0, which any field of this type holds until it is set.
        ''' </summary>
        esriSLSSolid
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriSimpleMarkerStyle
        esriSMSCircle
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriSplitPolicyType
        esriSPTGeometryRatio
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriTextCase
        esriTCNormal
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriTextDirection
        ''' <summary>
        ''' esriTDHorizontal is the only direction this enum can carry in either direction of the
        ''' exchange.
        ''' </summary>
        esriTDHorizontal
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriTextHorizontalAlignment
        esriTHALeft
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriTextPosition
        esriTPNormal
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriTextVerticalAlignment
        esriTVATop
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriUnits
        ''' <summary>
        ''' esriUnknownUnits is what any units field of this type holds unless something assigns it.
        ''' </summary>
        esriUnknownUnits
    End Enum

    <XmlTypeAttribute(Namespace:="http://www.esri.com/schemas/ArcGIS/9.3")> _
    Public Enum esriVertPosEnum
        ''' <summary>
        ''' esriAbove is the single member. Like the other enums, it serializes by name under the
        ''' ArcGIS 9.3 namespace.
        ''' </summary>
        esriAbove
    End Enum

End Namespace
