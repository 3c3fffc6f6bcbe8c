' Wraps a remote map service as a typed SOAP client: each operation packs its arguments into an
' object array, passes that array with the operation's name to the inherited
' SoapHttpClientProtocol, and casts the first slot of the reply to the declared result type. Every
' operation has three forms that share one name string: a blocking call built on Invoke, a Begin
' form that starts the same request with BeginInvoke, and an End form that takes the IAsyncResult,
' calls EndInvoke and casts the reply. The class has no fields of its own, so all calls share the
' base class settings, mainly Url, which the constructor points at the service endpoint and every
' request reads. The attributes fix the message shape: document/literal, parameters wrapped in an
' element named after the operation, child elements unqualified, and the reply element named
' Result. FromMapPoints is the one operation that returns two values, the second through a ByRef
' array.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace gov.virginia.gismaps
    
    ''' <summary>
    ''' Names the SOAP binding and target namespace that the operations below belong to. The
    ''' XmlInclude entries register PropertySetProperty arrays, Patch and Element with the
    ''' serializer, so it can write and read them where a more general type is declared.
    ''' DebuggerStepThrough makes the debugger step over these members, and the designer category
    ''' makes the component open as code rather than on a design surface.
    ''' </summary>
    <System.Web.Services.WebServiceBindingAttribute(Name:="MapServerBinding", [Namespace]:="http://www.esri.com/schemas/ArcGIS/9.3"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PropertySetProperty())),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Patch)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Element))>  _
    Public Class VBMP2006_2007_MapServer
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Sets up the base protocol with its defaults and then fixes Url on the service endpoint.
        ''' Every later Invoke and BeginInvoke posts to whatever Url holds when it is called, so a
        ''' caller can point the same instance at another endpoint by setting Url after construction
        ''' and before the first request.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = "http://gismaps.virginia.gov/arcgis/services/VBMP2006_2007/MapServer"
        End Sub
        
        ''' <summary>
        ''' Blocking call with no arguments. The attribute makes the request an element named after
        ''' the operation in the service namespace, sent literal, and reads the reply element named
        ''' Result as a PropertySet. Invoke finds this method's metadata through the string it is
        ''' given, so the string must stay equal to the method name or the call cannot be matched.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDocumentInfo() As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> PropertySet
            ' New Object(-1) {} is an array whose upper bound is -1, so it has zero elements,
            ' which matches the zero parameters this method declares.
            Dim results() As Object = Me.Invoke("GetDocumentInfo", New Object(-1) {})
            ' Even with Option Strict off the cast is an explicit CType, so a reply of another
            ' type fails here at run time with InvalidCastException; a slot holding Nothing passes
            ' through the cast as Nothing.
            Return CType(results(0),PropertySet)
        End Function
        
        ''' <summary>
        ''' Starts the same GetDocumentInfo request without blocking and returns at once. There is
        ''' no SOAP attribute here because BeginInvoke looks up GetDocumentInfo by name and uses
        ''' that method's attributes, so the two have to be renamed together. The callback runs when
        ''' the reply arrives, possibly on another thread, and asyncState comes back through
        ''' IAsyncResult.AsyncState.
        ''' </summary>
        Public Function BeginGetDocumentInfo(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDocumentInfo", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the request started by BeginGetDocumentInfo has finished, then returns its
        ''' reply. Errors met while the request ran, including SOAP faults, are raised from this
        ''' call. An IAsyncResult taken from a different Begin method yields that request's results,
        ''' and the cast then fails if the types differ.
        ''' </summary>
        Public Function EndGetDocumentInfo(ByVal asyncResult As System.IAsyncResult) As PropertySet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),PropertySet)
        End Function
        
        ''' <summary>
        ''' Sends MapName as the only child element and reads back a TileImageInfo. The proxy does
        ''' not check MapName, so whatever the serializer writes for it, Nothing included, goes to
        ''' the server unchanged.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTileImageInfo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> TileImageInfo
            ' Invoke pairs the array entries with the method's declared parameters by position, so
            ' the order here must follow the signature.
            Dim results() As Object = Me.Invoke("GetTileImageInfo", New Object() {MapName})
            Return CType(results(0),TileImageInfo)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of GetTileImageInfo; it builds the same one-element array, so the
        ''' request body matches the blocking call exactly.
        ''' </summary>
        Public Function BeginGetTileImageInfo(ByVal MapName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTileImageInfo", New Object() {MapName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the request started by BeginGetTileImageInfo; call it once per IAsyncResult,
        ''' and expect faults from that request to be raised here.
        ''' </summary>
        Public Function EndGetTileImageInfo(ByVal asyncResult As System.IAsyncResult) As TileImageInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TileImageInfo)
        End Function
        
        ''' <summary>
        ''' Takes a whole LayerDescription where QueryFeatureData takes a LayerID, adds
        ''' QueryResultOptions to the QueryFilter, and returns a QueryResult rather than a
        ''' RecordSet. All four arguments are serialized as unqualified elements in the order they
        ''' are declared.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFeatureData2(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerDescription As LayerDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal QueryFilter As QueryFilter, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal QueryResultOptions As QueryResultOptions) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> QueryResult
            ' The four values must stay in signature order; if two entries of the same type were
            ' swapped, the request would still serialize but would carry them under the wrong
            ' element names.
            Dim results() As Object = Me.Invoke("QueryFeatureData2", New Object() {MapName, LayerDescription, QueryFilter, QueryResultOptions})
            Return CType(results(0),QueryResult)
        End Function
        
        ''' <summary>
        ''' Starts QueryFeatureData2 in the background with the same four values in the same order,
        ''' so the server receives the same body as the blocking form sends.
        ''' </summary>
        Public Function BeginQueryFeatureData2(ByVal MapName As String, ByVal LayerDescription As LayerDescription, ByVal QueryFilter As QueryFilter, ByVal QueryResultOptions As QueryResultOptions, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFeatureData2", New Object() {MapName, LayerDescription, QueryFilter, QueryResultOptions}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the QueryFeatureData2 request if needed and casts its Result to QueryResult.
        ''' </summary>
        Public Function EndQueryFeatureData2(ByVal asyncResult As System.IAsyncResult) As QueryResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),QueryResult)
        End Function
        
        ''' <summary>
        ''' Sends Index as an integer element and returns the Result string. There is no range check
        ''' in the proxy; an index the server rejects comes back as a fault, which Invoke raises as
        ''' a SoapException.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMapName(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Index As Integer) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            Dim results() As Object = Me.Invoke("GetMapName", New Object() {Index})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetMapName; the Integer Index is boxed into the object array just
        ''' as in the blocking form.
        ''' </summary>
        Public Function BeginGetMapName(ByVal Index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMapName", New Object() {Index}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetMapName and returns the name string, or Nothing if the slot is empty.
        ''' </summary>
        Public Function EndGetMapName(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Sends MapName and LayerID as two elements in that order and reads the reply as
        ''' SQLSyntaxInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSQLSyntaxInfo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerID As Integer) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> SQLSyntaxInfo
            Dim results() As Object = Me.Invoke("GetSQLSyntaxInfo", New Object() {MapName, LayerID})
            Return CType(results(0),SQLSyntaxInfo)
        End Function
        
        ''' <summary>
        ''' Starts GetSQLSyntaxInfo without blocking; MapName and LayerID are placed in the same
        ''' order as in the blocking form.
        ''' </summary>
        Public Function BeginGetSQLSyntaxInfo(ByVal MapName As String, ByVal LayerID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSQLSyntaxInfo", New Object() {MapName, LayerID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes GetSQLSyntaxInfo and casts the reply to SQLSyntaxInfo.
        ''' </summary>
        Public Function EndGetSQLSyntaxInfo(ByVal asyncResult As System.IAsyncResult) As SQLSyntaxInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),SQLSyntaxInfo)
        End Function
        
        ''' <summary>
        ''' Five arguments are sent in declared order, and the reply is an ImageResult. With the
        ''' wrapped style each element takes its name from the parameter, so this operation sends
        ''' MapDisplay where several others send MapImageDisplay; renaming a parameter of a blocking
        ''' method changes the element name on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExportScaleBar(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal ScaleBar As ScaleBar, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDescription As MapDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDisplay As ImageDisplay, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal BackGroundColor As Color, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal ImageDescription As ImageDescription) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ImageResult
            Dim results() As Object = Me.Invoke("ExportScaleBar", New Object() {ScaleBar, MapDescription, MapDisplay, BackGroundColor, ImageDescription})
            Return CType(results(0),ImageResult)
        End Function
        
        ''' <summary>
        ''' Starts ExportScaleBar in the background with the same five values in the same order.
        ''' </summary>
        Public Function BeginExportScaleBar(ByVal ScaleBar As ScaleBar, ByVal MapDescription As MapDescription, ByVal MapDisplay As ImageDisplay, ByVal BackGroundColor As Color, ByVal ImageDescription As ImageDescription, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ExportScaleBar", New Object() {ScaleBar, MapDescription, MapDisplay, BackGroundColor, ImageDescription}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes ExportScaleBar and returns the ImageResult from the reply.
        ''' </summary>
        Public Function EndExportScaleBar(ByVal asyncResult As System.IAsyncResult) As ImageResult
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ImageResult)
        End Function
        
        ''' <summary>
        ''' Sends MapName and LayerID and returns the Result element as a plain string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetVirtualCacheDirectory(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerID As Integer) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            Dim results() As Object = Me.Invoke("GetVirtualCacheDirectory", New Object() {MapName, LayerID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetVirtualCacheDirectory with the same two arguments.
        ''' </summary>
        Public Function BeginGetVirtualCacheDirectory(ByVal MapName As String, ByVal LayerID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetVirtualCacheDirectory", New Object() {MapName, LayerID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Ends GetVirtualCacheDirectory; the string comes back unchanged, or Nothing if the slot
        ''' is empty.
        ''' </summary>
        Public Function EndGetVirtualCacheDirectory(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Sends two Point values and a unit from the esriUnits enum, which the serializer writes
        ''' by member name, and reads back a Double. The proxy does no conversion of its own; the
        ''' number is whatever the server put in Result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ComputeDistance(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal FromPoint As Point, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal ToPoint As Point, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Units As esriUnits) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Double
            Dim results() As Object = Me.Invoke("ComputeDistance", New Object() {MapName, FromPoint, ToPoint, Units})
            ' CType on a Double slot unboxes it; if the slot held Nothing, VB's CType would give
            ' 0.0 instead of throwing.
            Return CType(results(0),Double)
        End Function
        
        ''' <summary>
        ''' Starts ComputeDistance without blocking; the enum value is boxed into the array just
        ''' like the points.
        ''' </summary>
        Public Function BeginComputeDistance(ByVal MapName As String, ByVal FromPoint As Point, ByVal ToPoint As Point, ByVal Units As esriUnits, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ComputeDistance", New Object() {MapName, FromPoint, ToPoint, Units}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes ComputeDistance and unboxes the Double reply.
        ''' </summary>
        Public Function EndComputeDistance(ByVal asyncResult As System.IAsyncResult) As Double
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Double)
        End Function
        
        ''' <summary>
        ''' Takes no arguments and returns a single esriImageReturnType value, read from the Result
        ''' element by member name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSupportedImageReturnTypes() As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> esriImageReturnType
            Dim results() As Object = Me.Invoke("GetSupportedImageReturnTypes", New Object(-1) {})
            ' CType unboxes the deserialized enum value back to esriImageReturnType.
            Return CType(results(0),esriImageReturnType)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of GetSupportedImageReturnTypes, with an empty argument array as in
        ''' the blocking call.
        ''' </summary>
        Public Function BeginGetSupportedImageReturnTypes(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSupportedImageReturnTypes", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes GetSupportedImageReturnTypes and returns the enum value.
        ''' </summary>
        Public Function EndGetSupportedImageReturnTypes(ByVal asyncResult As System.IAsyncResult) As esriImageReturnType
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),esriImageReturnType)
        End Function
        
        ''' <summary>
        ''' Identifies the layer by LayerID, not by the LayerDescription that QueryFeatureIDs2
        ''' takes, applies the QueryFilter, and returns a FIDSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFeatureIDs(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerID As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal QueryFilter As QueryFilter) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> FIDSet
            Dim results() As Object = Me.Invoke("QueryFeatureIDs", New Object() {MapName, LayerID, QueryFilter})
            Return CType(results(0),FIDSet)
        End Function
        
        ''' <summary>
        ''' Starts QueryFeatureIDs in the background with MapName, LayerID and QueryFilter in
        ''' signature order.
        ''' </summary>
        Public Function BeginQueryFeatureIDs(ByVal MapName As String, ByVal LayerID As Integer, ByVal QueryFilter As QueryFilter, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFeatureIDs", New Object() {MapName, LayerID, QueryFilter}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes QueryFeatureIDs and casts the reply to FIDSet.
        ''' </summary>
        Public Function EndQueryFeatureIDs(ByVal asyncResult As System.IAsyncResult) As FIDSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FIDSet)
        End Function
        
        ''' <summary>
        ''' Same inputs as QueryFeatureIDs, but the reply is read as a RecordSet instead of a
        ''' FIDSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFeatureData(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerID As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal QueryFilter As QueryFilter) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> RecordSet
            Dim results() As Object = Me.Invoke("QueryFeatureData", New Object() {MapName, LayerID, QueryFilter})
            Return CType(results(0),RecordSet)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of QueryFeatureData with the same three arguments.
        ''' </summary>
        Public Function BeginQueryFeatureData(ByVal MapName As String, ByVal LayerID As Integer, ByVal QueryFilter As QueryFilter, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFeatureData", New Object() {MapName, LayerID, QueryFilter}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Ends QueryFeatureData and returns the RecordSet.
        ''' </summary>
        Public Function EndQueryFeatureData(ByVal asyncResult As System.IAsyncResult) As RecordSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),RecordSet)
        End Function
        
        ''' <summary>
        ''' Sends the screen X and Y coordinates as two separate integer arrays, each wrapped in an
        ''' element named after its parameter with one Int element per value, and reads back a
        ''' Multipoint. The proxy neither compares their lengths nor pairs the values; both arrays
        ''' go to the server as given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ToMapPoints(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDescription As MapDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapImageDisplay As ImageDisplay, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByVal ScreenXValues() As Integer, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByVal ScreenYValues() As Integer) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Multipoint
            ' X values come before Y values in this array, matching the signature; swapping them
            ' would still serialize, but under the wrong element names.
            Dim results() As Object = Me.Invoke("ToMapPoints", New Object() {MapDescription, MapImageDisplay, ScreenXValues, ScreenYValues})
            Return CType(results(0),Multipoint)
        End Function
        
        ''' <summary>
        ''' Starts ToMapPoints without blocking; the arrays are placed in the request array, not
        ''' copied by this code, so changing them before the request is written could alter what is
        ''' sent.
        ''' </summary>
        Public Function BeginToMapPoints(ByVal MapDescription As MapDescription, ByVal MapImageDisplay As ImageDisplay, ByVal ScreenXValues() As Integer, ByVal ScreenYValues() As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ToMapPoints", New Object() {MapDescription, MapImageDisplay, ScreenXValues, ScreenYValues}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes ToMapPoints and casts the reply to Multipoint.
        ''' </summary>
        Public Function EndToMapPoints(ByVal asyncResult As System.IAsyncResult) As Multipoint
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Multipoint)
        End Function
        
        ''' <summary>
        ''' Sends MapName and returns the TileCacheInfo from the Result element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTileCacheInfo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> TileCacheInfo
            Dim results() As Object = Me.Invoke("GetTileCacheInfo", New Object() {MapName})
            Return CType(results(0),TileCacheInfo)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetTileCacheInfo with the one MapName argument.
        ''' </summary>
        Public Function BeginGetTileCacheInfo(ByVal MapName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTileCacheInfo", New Object() {MapName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes GetTileCacheInfo and returns the TileCacheInfo.
        ''' </summary>
        Public Function EndGetTileCacheInfo(ByVal asyncResult As System.IAsyncResult) As TileCacheInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),TileCacheInfo)
        End Function
        
        ''' <summary>
        ''' Sends the map and display descriptions plus an array of layer IDs, each ID written as an
        ''' Int element. The reply is an array under Result whose items carry no explicit element
        ''' name, so the serializer names them after the item type. IsNullable false on those items
        ''' means null entries are not written as nil elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryHyperlinks(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDescription As MapDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapImageDisplay As ImageDisplay, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByVal LayerIDs() As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false),  System.Xml.Serialization.XmlArrayAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> MapServerHyperlink()
            Dim results() As Object = Me.Invoke("QueryHyperlinks", New Object() {MapDescription, MapImageDisplay, LayerIDs})
            ' The cast is to an array type, so an empty Result gives a zero-length array and a
            ' missing one gives Nothing; callers should check for both.
            Return CType(results(0),MapServerHyperlink())
        End Function
        
        ''' <summary>
        ''' Starts QueryHyperlinks in the background with the same three values in signature order.
        ''' </summary>
        Public Function BeginQueryHyperlinks(ByVal MapDescription As MapDescription, ByVal MapImageDisplay As ImageDisplay, ByVal LayerIDs() As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryHyperlinks", New Object() {MapDescription, MapImageDisplay, LayerIDs}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes QueryHyperlinks and casts the reply to the MapServerHyperlink array.
        ''' </summary>
        Public Function EndQueryHyperlinks(ByVal asyncResult As System.IAsyncResult) As MapServerHyperlink()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),MapServerHyperlink())
        End Function
        
        ''' <summary>
        ''' Sends MapName and LayerID and reads back a Boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HasLayerCache(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerID As Integer) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Boolean
            Dim results() As Object = Me.Invoke("HasLayerCache", New Object() {MapName, LayerID})
            ' CType unboxes the Boolean; a slot holding Nothing would turn into False, so an
            ' absent Result cannot be told apart from a false answer.
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of HasLayerCache.
        ''' </summary>
        Public Function BeginHasLayerCache(ByVal MapName As String, ByVal LayerID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HasLayerCache", New Object() {MapName, LayerID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes HasLayerCache and unboxes the Boolean, with the same Nothing-to-False rule as
        ''' the blocking form.
        ''' </summary>
        Public Function EndHasLayerCache(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Like QueryFeatureIDs, but the layer is given as a LayerDescription instead of a LayerID;
        ''' the reply is still a FIDSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFeatureIDs2(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerDescription As LayerDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal QueryFilter As QueryFilter) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> FIDSet
            Dim results() As Object = Me.Invoke("QueryFeatureIDs2", New Object() {MapName, LayerDescription, QueryFilter})
            Return CType(results(0),FIDSet)
        End Function
        
        ''' <summary>
        ''' Starts QueryFeatureIDs2 with MapName, LayerDescription and QueryFilter in signature
        ''' order.
        ''' </summary>
        Public Function BeginQueryFeatureIDs2(ByVal MapName As String, ByVal LayerDescription As LayerDescription, ByVal QueryFilter As QueryFilter, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFeatureIDs2", New Object() {MapName, LayerDescription, QueryFilter}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Ends QueryFeatureIDs2 and returns the FIDSet.
        ''' </summary>
        Public Function EndQueryFeatureIDs2(ByVal asyncResult As System.IAsyncResult) As FIDSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FIDSet)
        End Function
        
        ''' <summary>
        ''' Takes no arguments and returns the Result string; the empty array matches the empty
        ''' parameter list, as in GetDocumentInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDefaultMapName() As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            Dim results() As Object = Me.Invoke("GetDefaultMapName", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetDefaultMapName.
        ''' </summary>
        Public Function BeginGetDefaultMapName(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDefaultMapName", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetDefaultMapName and returns the string.
        ''' </summary>
        Public Function EndGetDefaultMapName(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Same inputs as QueryFeatureIDs2, but returns only an Integer count; an empty slot would
        ''' cast to 0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFeatureCount2(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerDescription As LayerDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal QueryFilter As QueryFilter) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Integer
            Dim results() As Object = Me.Invoke("QueryFeatureCount2", New Object() {MapName, LayerDescription, QueryFilter})
            ' CType unboxes the Integer count from the reply.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Starts QueryFeatureCount2 without blocking.
        ''' </summary>
        Public Function BeginQueryFeatureCount2(ByVal MapName As String, ByVal LayerDescription As LayerDescription, ByVal QueryFilter As QueryFilter, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFeatureCount2", New Object() {MapName, LayerDescription, QueryFilter}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes QueryFeatureCount2 and returns the count.
        ''' </summary>
        Public Function EndQueryFeatureCount2(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Sends six arguments: the map and display descriptions, a SearchShape typed as Geometry,
        ''' an integer Tolerance, an esriIdentifyOption value written by member name, and LayerIDs
        ''' as Int items. The reply is an array of MapServerIdentifyResult under Result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Identify(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDescription As MapDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapImageDisplay As ImageDisplay, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SearchShape As Geometry, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Tolerance As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal IdentifyOption As esriIdentifyOption, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByVal LayerIDs() As Integer) As <System.Xml.Serialization.XmlArrayAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> MapServerIdentifyResult()
            ' The six values follow the signature exactly; Tolerance and IdentifyOption are value
            ' types and are boxed as they go into the array.
            Dim results() As Object = Me.Invoke("Identify", New Object() {MapDescription, MapImageDisplay, SearchShape, Tolerance, IdentifyOption, LayerIDs})
            Return CType(results(0),MapServerIdentifyResult())
        End Function
        
        ''' <summary>
        ''' Starts Identify in the background with the same six values in the same order.
        ''' </summary>
        Public Function BeginIdentify(ByVal MapDescription As MapDescription, ByVal MapImageDisplay As ImageDisplay, ByVal SearchShape As Geometry, ByVal Tolerance As Integer, ByVal IdentifyOption As esriIdentifyOption, ByVal LayerIDs() As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Identify", New Object() {MapDescription, MapImageDisplay, SearchShape, Tolerance, IdentifyOption, LayerIDs}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes Identify and casts the reply to the MapServerIdentifyResult array, which may
        ''' be empty or Nothing.
        ''' </summary>
        Public Function EndIdentify(ByVal asyncResult As System.IAsyncResult) As MapServerIdentifyResult()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),MapServerIdentifyResult())
        End Function
        
        ''' <summary>
        ''' Sends MapName and reads back a Boolean, where an empty slot reads as False.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsFixedScaleMap(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Boolean
            Dim results() As Object = Me.Invoke("IsFixedScaleMap", New Object() {MapName})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of IsFixedScaleMap.
        ''' </summary>
        Public Function BeginIsFixedScaleMap(ByVal MapName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("IsFixedScaleMap", New Object() {MapName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Ends IsFixedScaleMap and returns the Boolean.
        ''' </summary>
        Public Function EndIsFixedScaleMap(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Sends MapName, an array of layer IDs as Int items, a MapServerLegendPatch and an
        ''' ImageType, and reads back an array of MapServerLegendInfo. The proxy itself does not
        ''' treat a Nothing or empty LayerIDs any differently.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLegendInfo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByVal LayerIDs() As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LegendPatch As MapServerLegendPatch, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal ImageType As ImageType) As <System.Xml.Serialization.XmlArrayAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> MapServerLegendInfo()
            Dim results() As Object = Me.Invoke("GetLegendInfo", New Object() {MapName, LayerIDs, LegendPatch, ImageType})
            Return CType(results(0),MapServerLegendInfo())
        End Function
        
        ''' <summary>
        ''' Starts GetLegendInfo in the background with the four values in signature order.
        ''' </summary>
        Public Function BeginGetLegendInfo(ByVal MapName As String, ByVal LayerIDs() As Integer, ByVal LegendPatch As MapServerLegendPatch, ByVal ImageType As ImageType, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetLegendInfo", New Object() {MapName, LayerIDs, LegendPatch, ImageType}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetLegendInfo and casts the reply to the MapServerLegendInfo array.
        ''' </summary>
        Public Function EndGetLegendInfo(ByVal asyncResult As System.IAsyncResult) As MapServerLegendInfo()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),MapServerLegendInfo())
        End Function
        
        ''' <summary>
        ''' The only operation with two outputs. The return value is the integer array read from the
        ''' reply element ScreenXValues, and the ByRef ScreenYValues receives the second array.
        ''' Whatever array the caller passes in ScreenYValues is not put into the request and is
        ''' overwritten on return.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FromMapPoints(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDescription As MapDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapImageDisplay As ImageDisplay, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapPoints As Multipoint, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByRef ScreenYValues() As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false),  System.Xml.Serialization.XmlArrayAttribute("ScreenXValues", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Integer()
            ' Only the three input values go into the request array, so the incoming ScreenYValues
            ' plays no part in the message.
            Dim results() As Object = Me.Invoke("FromMapPoints", New Object() {MapDescription, MapImageDisplay, MapPoints})
            ' results(1) holds the second output, the Y values, and is assigned before the return
            ' so the ByRef argument is filled even though the function returns the X values.
            ScreenYValues = CType(results(1),Integer())
            ' results(0) is the element named ScreenXValues, cast to an Integer array.
            Return CType(results(0),Integer())
        End Function
        
        ''' <summary>
        ''' Unlike the blocking form, this takes no ScreenYValues argument, because the Y values
        ''' only exist once the reply has arrived; they come back through EndFromMapPoints.
        ''' </summary>
        Public Function BeginFromMapPoints(ByVal MapDescription As MapDescription, ByVal MapImageDisplay As ImageDisplay, ByVal MapPoints As Multipoint, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("FromMapPoints", New Object() {MapDescription, MapImageDisplay, MapPoints}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the ByRef array that receives the Y values from results(1) and returns the X
        ''' values from results(0), matching the blocking form's contract once the request is done.
        ''' </summary>
        Public Function EndFromMapPoints(ByVal asyncResult As System.IAsyncResult, ByRef ScreenYValues() As Integer) As Integer()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ScreenYValues = CType(results(1),Integer())
            Return CType(results(0),Integer())
        End Function
        
        ''' <summary>
        ''' Sends MapName and returns a CacheDescriptionInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCacheDescriptionInfo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> CacheDescriptionInfo
            Dim results() As Object = Me.Invoke("GetCacheDescriptionInfo", New Object() {MapName})
            Return CType(results(0),CacheDescriptionInfo)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetCacheDescriptionInfo.
        ''' </summary>
        Public Function BeginGetCacheDescriptionInfo(ByVal MapName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetCacheDescriptionInfo", New Object() {MapName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetCacheDescriptionInfo and returns the description.
        ''' </summary>
        Public Function EndGetCacheDescriptionInfo(ByVal asyncResult As System.IAsyncResult) As CacheDescriptionInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),CacheDescriptionInfo)
        End Function
        
        ''' <summary>
        ''' Sends MapName, three integers for Level, Row and Column, and a Format string, in that
        ''' order. The reply's Result is declared as base64Binary, so the serializer decodes the
        ''' base64 text into raw bytes before this method sees it. The proxy does not check any of
        ''' the indices.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMapTile(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Level As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Row As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Column As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Format As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("GetMapTile", New Object() {MapName, Level, Row, Column, Format})
            ' The cast gives the decoded tile bytes as a Byte array; an absent Result gives
            ' Nothing.
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Starts GetMapTile without blocking; Level, Row and Column keep the same positions as in
        ''' the blocking form.
        ''' </summary>
        Public Function BeginGetMapTile(ByVal MapName As String, ByVal Level As Integer, ByVal Row As Integer, ByVal Column As Integer, ByVal Format As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMapTile", New Object() {MapName, Level, Row, Column, Format}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetMapTile and returns the decoded bytes.
        ''' </summary>
        Public Function EndGetMapTile(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Same as GetMapTile except that LayerID comes second, moving Level, Row, Column and
        ''' Format one position along. The reply is again base64 decoded into bytes.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLayerTile(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerID As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Level As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Row As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Column As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Format As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary")> Byte()
            Dim results() As Object = Me.Invoke("GetLayerTile", New Object() {MapName, LayerID, Level, Row, Column, Format})
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Starts GetLayerTile with the six values in signature order.
        ''' </summary>
        Public Function BeginGetLayerTile(ByVal MapName As String, ByVal LayerID As Integer, ByVal Level As Integer, ByVal Row As Integer, ByVal Column As Integer, ByVal Format As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetLayerTile", New Object() {MapName, LayerID, Level, Row, Column, Format}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetLayerTile and returns the decoded tile bytes.
        ''' </summary>
        Public Function EndGetLayerTile(ByVal asyncResult As System.IAsyncResult) As Byte()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Byte())
        End Function
        
        ''' <summary>
        ''' Sends MapName and returns a MapServerInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerInfo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> MapServerInfo
            Dim results() As Object = Me.Invoke("GetServerInfo", New Object() {MapName})
            Return CType(results(0),MapServerInfo)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetServerInfo.
        ''' </summary>
        Public Function BeginGetServerInfo(ByVal MapName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetServerInfo", New Object() {MapName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetServerInfo and casts the reply to MapServerInfo.
        ''' </summary>
        Public Function EndGetServerInfo(ByVal asyncResult As System.IAsyncResult) As MapServerInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),MapServerInfo)
        End Function
        
        ''' <summary>
        ''' Takes no arguments and returns an Integer. The proxy does nothing to relate this count
        ''' to the Index that GetMapName accepts.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMapCount() As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Integer
            Dim results() As Object = Me.Invoke("GetMapCount", New Object(-1) {})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetMapCount with an empty argument array.
        ''' </summary>
        Public Function BeginGetMapCount(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetMapCount", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetMapCount and unboxes the Integer, where an empty slot would give 0.
        ''' </summary>
        Public Function EndGetMapCount(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Counts by LayerID and QueryFilter, the LayerID form of QueryFeatureCount2, and returns
        ''' an Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFeatureCount(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerID As Integer, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal QueryFilter As QueryFilter) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Integer
            Dim results() As Object = Me.Invoke("QueryFeatureCount", New Object() {MapName, LayerID, QueryFilter})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Starts QueryFeatureCount without blocking.
        ''' </summary>
        Public Function BeginQueryFeatureCount(ByVal MapName As String, ByVal LayerID As Integer, ByVal QueryFilter As QueryFilter, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFeatureCount", New Object() {MapName, LayerID, QueryFilter}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes QueryFeatureCount and returns the count.
        ''' </summary>
        Public Function EndQueryFeatureCount(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Takes no arguments and returns a PropertySet, the same result type as GetDocumentInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServiceConfigurationInfo() As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> PropertySet
            Dim results() As Object = Me.Invoke("GetServiceConfigurationInfo", New Object(-1) {})
            Return CType(results(0),PropertySet)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetServiceConfigurationInfo.
        ''' </summary>
        Public Function BeginGetServiceConfigurationInfo(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetServiceConfigurationInfo", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetServiceConfigurationInfo and returns the PropertySet.
        ''' </summary>
        Public Function EndGetServiceConfigurationInfo(ByVal asyncResult As System.IAsyncResult) As PropertySet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),PropertySet)
        End Function
        
        ''' <summary>
        ''' Sends MapName and returns a CacheControlInfo.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCacheControlInfo(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> CacheControlInfo
            Dim results() As Object = Me.Invoke("GetCacheControlInfo", New Object() {MapName})
            Return CType(results(0),CacheControlInfo)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetCacheControlInfo.
        ''' </summary>
        Public Function BeginGetCacheControlInfo(ByVal MapName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetCacheControlInfo", New Object() {MapName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetCacheControlInfo and returns the CacheControlInfo.
        ''' </summary>
        Public Function EndGetCacheControlInfo(ByVal asyncResult As System.IAsyncResult) As CacheControlInfo
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),CacheControlInfo)
        End Function
        
        ''' <summary>
        ''' Sends MapName and reads back a Boolean, where an empty slot reads as False.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HasSingleFusedMapCache(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Boolean
            Dim results() As Object = Me.Invoke("HasSingleFusedMapCache", New Object() {MapName})
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of HasSingleFusedMapCache.
        ''' </summary>
        Public Function BeginHasSingleFusedMapCache(ByVal MapName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HasSingleFusedMapCache", New Object() {MapName}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes HasSingleFusedMapCache and returns the Boolean.
        ''' </summary>
        Public Function EndHasSingleFusedMapCache(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function
        
        ''' <summary>
        ''' Sends MapName and LayerID and returns the Result string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCacheName(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapName As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal LayerID As Integer) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
            Dim results() As Object = Me.Invoke("GetCacheName", New Object() {MapName, LayerID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Asynchronous start of GetCacheName with the same two arguments.
        ''' </summary>
        Public Function BeginGetCacheName(ByVal MapName As String, ByVal LayerID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetCacheName", New Object() {MapName, LayerID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes GetCacheName and returns the string.
        ''' </summary>
        Public Function EndGetCacheName(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Sends the map description and image display and reads back a Double from Result, where
        ''' an empty slot would give 0.0.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ComputeScale(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDescription As MapDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapImageDisplay As ImageDisplay) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> Double
            Dim results() As Object = Me.Invoke("ComputeScale", New Object() {MapDescription, MapImageDisplay})
            Return CType(results(0),Double)
        End Function
        
        ''' <summary>
        ''' Starts ComputeScale in the background with the two descriptions in signature order.
        ''' </summary>
        Public Function BeginComputeScale(ByVal MapDescription As MapDescription, ByVal MapImageDisplay As ImageDisplay, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ComputeScale", New Object() {MapDescription, MapImageDisplay}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes ComputeScale and unboxes the Double.
        ''' </summary>
        Public Function EndComputeScale(ByVal asyncResult As System.IAsyncResult) As Double
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Double)
        End Function
        
        ''' <summary>
        ''' Sends seven values: the two descriptions, SearchString, the Contains flag, SearchFields
        ''' as a single string, an esriFindOption written by member name, and LayerIDs as Int items.
        ''' The reply is an array of MapServerFindResult. The proxy does not split or validate
        ''' SearchFields; it goes out as one string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Find(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDescription As MapDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapImageDisplay As ImageDisplay, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SearchString As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Contains As Boolean, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SearchFields As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal FindOption As esriFindOption, <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute("Int", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> ByVal LayerIDs() As Integer) As <System.Xml.Serialization.XmlArrayAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> MapServerFindResult()
            Dim results() As Object = Me.Invoke("Find", New Object() {MapDescription, MapImageDisplay, SearchString, Contains, SearchFields, FindOption, LayerIDs})
            Return CType(results(0),MapServerFindResult())
        End Function
        
        ''' <summary>
        ''' Starts Find in the background with the seven values in signature order.
        ''' </summary>
        Public Function BeginFind(ByVal MapDescription As MapDescription, ByVal MapImageDisplay As ImageDisplay, ByVal SearchString As String, ByVal Contains As Boolean, ByVal SearchFields As String, ByVal FindOption As esriFindOption, ByVal LayerIDs() As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Find", New Object() {MapDescription, MapImageDisplay, SearchString, Contains, SearchFields, FindOption, LayerIDs}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes Find and casts the reply to the MapServerFindResult array, which may be empty
        ''' or Nothing.
        ''' </summary>
        Public Function EndFind(ByVal asyncResult As System.IAsyncResult) As MapServerFindResult()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),MapServerFindResult())
        End Function
        
        ''' <summary>
        ''' Sends only a MapDescription and an ImageDescription and reads back a MapImage. Unlike
        ''' most map-drawing calls here, it takes no ImageDisplay argument.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", ResponseNamespace:="http://www.esri.com/schemas/ArcGIS/9.3", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExportMapImage(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MapDescription As MapDescription, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal ImageDescription As ImageDescription) As <System.Xml.Serialization.XmlElementAttribute("Result", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> MapImage
            Dim results() As Object = Me.Invoke("ExportMapImage", New Object() {MapDescription, ImageDescription})
            Return CType(results(0),MapImage)
        End Function
        
        ''' <summary>
        ''' Starts ExportMapImage without blocking, with the same two values in the same order.
        ''' </summary>
        Public Function BeginExportMapImage(ByVal MapDescription As MapDescription, ByVal ImageDescription As ImageDescription, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ExportMapImage", New Object() {MapDescription, ImageDescription}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes ExportMapImage and casts the reply to MapImage.
        ''' </summary>
        Public Function EndExportMapImage(ByVal asyncResult As System.IAsyncResult) As MapImage
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),MapImage)
        End Function
    End Class
End Namespace
