' Exposes a remote SOAP web service as ordinary method calls, with each remote operation appearing
' as a trio: a blocking method, a Begin method that starts the same call without blocking, and an
' End method that collects that call's result. All three forward to the inherited Invoke,
' BeginInvoke or EndInvoke, passing the operation name and the arguments boxed into an Object
' array in declaration order. The base class finds the blocking method of that name by reflection
' and reads its SOAP attribute to build the request. It returns the response values as an array
' whose first element is cast to the declared return type. The only state is the inherited
' endpoint Url and connection settings, which every call on one instance shares.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MoneyGate
    
    ''' <summary>
    ''' The debugger attribute makes step-into pass over these methods. The designer category opens
    ''' the file as code rather than in a visual designer. The binding attribute names the SOAP
    ''' binding and the XML namespace that qualifies every request and response element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="MoneyGateSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class MoneyGate
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Creating the proxy sends nothing; a request goes out only when one of the operation
        ''' methods below is called.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Each call reads Url when it starts, so a caller may assign a different endpoint
            ' after construction, and every later call on this instance goes there.
            Me.Url = "https://192.168.1.151/MoneyGate/service.asmx"
        End Sub
        
        ''' <summary>
        ''' Document/literal with wrapped parameters means the request body is one element named
        ''' after the operation, holding one child per parameter. The response is one element whose
        ''' child becomes results(0). The action string is what Invoke places in the SOAPAction
        ''' header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLiveupdateVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLiveupdateVersion() As String
            ' New Object(-1) {} has upper bound -1, so it holds zero elements, matching an
            ' operation with no parameters. Invoke blocks until the response arrives and throws a
            ' SoapException if the service answers with a fault.
            Dim results() As Object = Me.Invoke("GetLiveupdateVersion", New Object(-1) {})
            ' The array has one entry for the single return value. If that entry is Nothing, CType
            ' passes Nothing to the caller rather than raising.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. The name given must be that of the blocking
        ''' method, because BeginInvoke reads that method's attribute and signature, not this one's,
        ''' to build the message.
        ''' </summary>
        Public Function BeginGetLiveupdateVersion(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The callback runs once the call has completed or failed. asyncState comes back
            ' unchanged as the AsyncState of the returned IAsyncResult, so one callback can tell
            ' several pending calls apart.
            Return Me.BeginInvoke("GetLiveupdateVersion", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Takes the IAsyncResult returned by BeginGetLiveupdateVersion on this same proxy. Passing
        ''' the result of another operation's Begin method returns that operation's values, and the
        ''' cast to String fails when the value is an XmlNode.
        ''' </summary>
        Public Function EndGetLiveupdateVersion(ByVal asyncResult As System.IAsyncResult) As String
            ' EndInvoke waits if the call has not finished yet. It rethrows any fault or transport
            ' error that ended the request, so errors appear wherever End is called, often inside
            ' the callback.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Sends two strings as child elements named Password and LocaliID. Renaming a parameter
        ''' here also renames the element sent on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateTable(ByVal Password As String, ByVal LocaliID As String) As String
            ' The array must follow UpdateTable's parameter order, because the base class pairs
            ' values with parameter names by position. Swapping the two entries would send each
            ' value under the other's element.
            Dim results() As Object = Me.Invoke("UpdateTable", New Object() {Password, LocaliID})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Begin methods add callback and asyncState after the operation's own parameters. Only the
        ''' operation's parameters go into the argument array.
        ''' </summary>
        Public Function BeginUpdateTable(ByVal Password As String, ByVal LocaliID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This array must match the one in UpdateTable in content and order, since both are
            ' serialized against UpdateTable's signature. Adding or reordering a parameter means
            ' changing all three methods together.
            Return Me.BeginInvoke("UpdateTable", New Object() {Password, LocaliID}, callback, asyncState)
        End Function
        
        Public Function EndUpdateTable(ByVal asyncResult As System.IAsyncResult) As String
            ' Shares its result layout with UpdateTable: one string in results(0).
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' DoAvg is typed String, so the text the caller supplies is sent as it is, with no
        ''' conversion in the proxy.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateTableDeep", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateTableDeep(ByVal Password As String, ByVal DoAvg As String) As String
            ' Same shape as UpdateTable: two strings go out in declaration order and one string
            ' comes back.
            Dim results() As Object = Me.Invoke("UpdateTableDeep", New Object() {Password, DoAvg})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginUpdateTableDeep(ByVal Password As String, ByVal DoAvg As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Mirrors the array built in UpdateTableDeep; the two must stay in step.
            Return Me.BeginInvoke("UpdateTableDeep", New Object() {Password, DoAvg}, callback, asyncState)
        End Function
        
        Public Function EndUpdateTableDeep(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Takes no arguments, so, like GetLiveupdateVersion, it sends an empty wrapper element and
        ''' reads back a single string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateWebService", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateWebService() As String
            Dim results() As Object = Me.Invoke("UpdateWebService", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginUpdateWebService(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The empty array again means no parameters; only the callback and state travel with
            ' the request.
            Return Me.BeginInvoke("UpdateWebService", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndUpdateWebService(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Returns XmlNode instead of a typed class, so the caller receives raw XML and must
        ''' navigate it. A change in the structure of the service's result shows up at the caller,
        ''' not in this proxy.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WsTest", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WsTest(ByVal Pwd As String) As System.Xml.XmlNode
            ' The one-element array carries Pwd as the only child of the WsTest wrapper.
            Dim results() As Object = Me.Invoke("WsTest", New Object() {Pwd})
            ' The cast accepts a node or Nothing, so callers should test for Nothing before
            ' reading child nodes.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginWsTest(ByVal Pwd As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Builds the same one-element array as WsTest, since both are serialized against
            ' WsTest's signature.
            Return Me.BeginInvoke("WsTest", New Object() {Pwd}, callback, asyncState)
        End Function
        
        Public Function EndWsTest(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Parameterless like UpdateWebService, but the result comes back as an XmlNode rather than
        ''' a string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WsTime", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WsTime() As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("WsTime", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginWsTime(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("WsTime", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns whatever node the WsTime response held; the same Nothing check as for WsTest
        ''' applies.
        ''' </summary>
        Public Function EndWsTime(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Sends six strings in the order UsrName, Pin, SiteKey, SessionCode, MyWork, MyDtl. MyWork
        ''' and MyDtl are plain strings, so any structured content must be turned into text by the
        ''' caller, and the XML writer escapes it as element text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendWork", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendWork(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal SessionCode As String, ByVal MyWork As String, ByVal MyDtl As String) As System.Xml.XmlNode
            ' For example, SendWork("a","b","c","d","e","f") yields an array of those six values,
            ' each written as a child of the SendWork element named after its parameter, so "d"
            ' goes out as SessionCode.
            Dim results() As Object = Me.Invoke("SendWork", New Object() {UsrName, Pin, SiteKey, SessionCode, MyWork, MyDtl})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginSendWork(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal SessionCode As String, ByVal MyWork As String, ByVal MyDtl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Keeps the same six-element order as SendWork; the callback and state are not
            ' serialized.
            Return Me.BeginInvoke("SendWork", New Object() {UsrName, Pin, SiteKey, SessionCode, MyWork, MyDtl}, callback, asyncState)
        End Function
        
        Public Function EndSendWork(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Has the same parameter list as SendWork and differs only in operation name and SOAP
        ''' action, so identical arguments can be passed to either.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendWorkComplete", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendWorkComplete(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal SessionCode As String, ByVal MyWork As String, ByVal MyDtl As String) As System.Xml.XmlNode
            ' Positions match SendWork's array exactly; reordering one without the other would
            ' send values under the wrong elements.
            Dim results() As Object = Me.Invoke("SendWorkComplete", New Object() {UsrName, Pin, SiteKey, SessionCode, MyWork, MyDtl})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginSendWorkComplete(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal SessionCode As String, ByVal MyWork As String, ByVal MyDtl As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SendWorkComplete", New Object() {UsrName, Pin, SiteKey, SessionCode, MyWork, MyDtl}, callback, asyncState)
        End Function
        
        Public Function EndSendWorkComplete(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            ' The node returned here comes from the SendWorkComplete response only when the
            ' IAsyncResult came from BeginSendWorkComplete on this proxy.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' UsrName, Pin and SiteKey lead every operation from SendWork onward, and each call sends
        ''' them again, since this class stores none of them between calls.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInterventiAll", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInterventiAll(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String) As System.Xml.XmlNode
            ' Holds only the three common values, in their fixed order.
            Dim results() As Object = Me.Invoke("GetInterventiAll", New Object() {UsrName, Pin, SiteKey})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetInterventiAll(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetInterventiAll", New Object() {UsrName, Pin, SiteKey}, callback, asyncState)
        End Function
        
        Public Function EndGetInterventiAll(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' CodiceOggetto is a Long, so it is written as a 64-bit XML integer. A caller holding the
        ''' code as text must parse it before calling.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInterventiApparecchio", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInterventiApparecchio(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal CodiceOggetto As Long, ByVal TipoOggettoDesc As String) As System.Xml.XmlNode
            ' The Long is boxed into the Object array, and the serializer formats it according to
            ' the declared parameter type; for example, 42 goes out as the text 42.
            Dim results() As Object = Me.Invoke("GetInterventiApparecchio", New Object() {UsrName, Pin, SiteKey, CodiceOggetto, TipoOggettoDesc})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetInterventiApparecchio(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal CodiceOggetto As Long, ByVal TipoOggettoDesc As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Long keeps its fourth position here as in the blocking method.
            Return Me.BeginInvoke("GetInterventiApparecchio", New Object() {UsrName, Pin, SiteKey, CodiceOggetto, TipoOggettoDesc}, callback, asyncState)
        End Function
        
        Public Function EndGetInterventiApparecchio(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Needs only the three common parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetMagazzino", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetMagazzino(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetMagazzino", New Object() {UsrName, Pin, SiteKey})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetMagazzino(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same three-element array as GetMagazzino.
            Return Me.BeginInvoke("GetMagazzino", New Object() {UsrName, Pin, SiteKey}, callback, asyncState)
        End Function
        
        Public Function EndGetMagazzino(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Takes eight parameters, with Id as a Long between SiteKey and Area; all the others are
        ''' strings.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SendTemplateItem", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendTemplateItem(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal Id As Long, ByVal Area As String, ByVal Titolo As String, ByVal Template As String, ByVal Preview As String) As System.Xml.XmlNode
            ' Id sits at index 3 of the array. Each value must stay at the index of its parameter
            ' for the serializer to pair it with the right element and type.
            Dim results() As Object = Me.Invoke("SendTemplateItem", New Object() {UsrName, Pin, SiteKey, Id, Area, Titolo, Template, Preview})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginSendTemplateItem(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal Id As Long, ByVal Area As String, ByVal Titolo As String, ByVal Template As String, ByVal Preview As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Argument order must match SendTemplateItem, including the Long at index 3.
            Return Me.BeginInvoke("SendTemplateItem", New Object() {UsrName, Pin, SiteKey, Id, Area, Titolo, Template, Preview}, callback, asyncState)
        End Function
        
        Public Function EndSendTemplateItem(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Takes the same Long Id as SendTemplateItem, after the three common parameters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTemplateItem", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTemplateItem(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal Id As Long) As System.Xml.XmlNode
            ' Four entries, with Id at index 3 as in SendTemplateItem.
            Dim results() As Object = Me.Invoke("GetTemplateItem", New Object() {UsrName, Pin, SiteKey, Id})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetTemplateItem(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal Id As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTemplateItem", New Object() {UsrName, Pin, SiteKey, Id}, callback, asyncState)
        End Function
        
        Public Function EndGetTemplateItem(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Needs only the three common parameters and returns the service's list as XML.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTemplateList", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTemplateList(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetTemplateList", New Object() {UsrName, Pin, SiteKey})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetTemplateList(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTemplateList", New Object() {UsrName, Pin, SiteKey}, callback, asyncState)
        End Function
        
        Public Function EndGetTemplateList(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Same parameters as GetTemplateList, but sent under its own operation name and action.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetTemplate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTemplate(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetTemplate", New Object() {UsrName, Pin, SiteKey})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetTemplate(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetTemplate", New Object() {UsrName, Pin, SiteKey}, callback, asyncState)
        End Function
        
        Public Function EndGetTemplate(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Another three-parameter operation; the caller reads its result from the returned node.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetParameter", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetParameter(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetParameter", New Object() {UsrName, Pin, SiteKey})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetParameter(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetParameter", New Object() {UsrName, Pin, SiteKey}, callback, asyncState)
        End Function
        
        Public Function EndGetParameter(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' GiriSelezionati and SessionCode follow the common three. SessionCode is fifth here but
        ''' fourth in SendWork and SendWorkComplete, so it is easy to misplace when copying code
        ''' between them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetWork", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWork(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal GiriSelezionati As String, ByVal SessionCode As String) As System.Xml.XmlNode
            ' Index 4 holds SessionCode; GiriSelezionati is at index 3.
            Dim results() As Object = Me.Invoke("GetWork", New Object() {UsrName, Pin, SiteKey, GiriSelezionati, SessionCode})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetWork(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal GiriSelezionati As String, ByVal SessionCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetWork", New Object() {UsrName, Pin, SiteKey, GiriSelezionati, SessionCode}, callback, asyncState)
        End Function
        
        Public Function EndGetWork(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' NomeLocale is the single extra string after the common three.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLocaleInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLocaleInfo(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal NomeLocale As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetLocaleInfo", New Object() {UsrName, Pin, SiteKey, NomeLocale})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetLocaleInfo(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal NomeLocale As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetLocaleInfo", New Object() {UsrName, Pin, SiteKey, NomeLocale}, callback, asyncState)
        End Function
        
        Public Function EndGetLocaleInfo(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Has the same shape as GetLocaleInfo; only the element name IdsLocale and the operation
        ''' differ.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLocaleInfoId", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLocaleInfoId(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal IdsLocale As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetLocaleInfoId", New Object() {UsrName, Pin, SiteKey, IdsLocale})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetLocaleInfoId(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal IdsLocale As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetLocaleInfoId", New Object() {UsrName, Pin, SiteKey, IdsLocale}, callback, asyncState)
        End Function
        
        Public Function EndGetLocaleInfoId(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' IdLocale is a String, so the proxy sends whatever text it is given. The element name
        ''' differs from GetLocaleInfoId by one letter, so the two are easy to confuse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLocale", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLocale(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal IdLocale As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetLocale", New Object() {UsrName, Pin, SiteKey, IdLocale})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetLocale(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal IdLocale As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetLocale", New Object() {UsrName, Pin, SiteKey, IdLocale}, callback, asyncState)
        End Function
        
        Public Function EndGetLocale(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Giorno is typed String, so the proxy performs no conversion or formatting on it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetASO", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetASO(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal Giorno As String) As System.Xml.XmlNode
            Dim results() As Object = Me.Invoke("GetASO", New Object() {UsrName, Pin, SiteKey, Giorno})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetASO(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal Giorno As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetASO", New Object() {UsrName, Pin, SiteKey, Giorno}, callback, asyncState)
        End Function
        
        Public Function EndGetASO(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Takes six strings. IdLocale, also used by GetLocale, is followed by Vese and CodeId.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetContatoriPrometeo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContatoriPrometeo(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal IdLocale As String, ByVal Vese As String, ByVal CodeId As String) As System.Xml.XmlNode
            ' The order is IdLocale, Vese, CodeId at indexes 3 to 5.
            Dim results() As Object = Me.Invoke("GetContatoriPrometeo", New Object() {UsrName, Pin, SiteKey, IdLocale, Vese, CodeId})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetContatoriPrometeo(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal IdLocale As String, ByVal Vese As String, ByVal CodeId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetContatoriPrometeo", New Object() {UsrName, Pin, SiteKey, IdLocale, Vese, CodeId}, callback, asyncState)
        End Function
        
        Public Function EndGetContatoriPrometeo(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' GiriSelezionati, also sent by GetWork, is the fourth and last parameter here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetASOGiri", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetASOGiri(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal GiriSelezionati As String) As System.Xml.XmlNode
            ' The four-entry array puts GiriSelezionati at index 3.
            Dim results() As Object = Me.Invoke("GetASOGiri", New Object() {UsrName, Pin, SiteKey, GiriSelezionati})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Function BeginGetASOGiri(ByVal UsrName As String, ByVal Pin As String, ByVal SiteKey As String, ByVal GiriSelezionati As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetASOGiri", New Object() {UsrName, Pin, SiteKey, GiriSelezionati}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' As with every End method, it expects the IAsyncResult from the matching Begin call on
        ''' this instance.
        ''' </summary>
        Public Function EndGetASOGiri(ByVal asyncResult As System.IAsyncResult) As System.Xml.XmlNode
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Xml.XmlNode)
        End Function
    End Class
    
End Namespace
