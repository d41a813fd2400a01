' Client proxy for a SOAP license web service over HTTP, exposing two operations, online
' registration with a text argument and a connectivity test. Each operation is offered both as a
' blocking call and as a Begin/End asynchronous pair. The constructor picks the endpoint from
' configuration or a built-in default. Every call then goes through the SoapHttpClientProtocol
' base, which serializes the arguments, posts them to Url and returns the response values as an
' object array. A Begin call is completed by passing its IAsyncResult to the matching End method.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace WebReference
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="VISLicenseWSSoap", [Namespace]:="http://tempuri.org/VISLicenseWS/VISLicenseWS")>  _
    Public Class VISLicenseWS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ' An appSettings entry under this key replaces the default service address, so the
        ' endpoint can be changed without a rebuild. It is read before the SOAP base class is
        ' built: under Mono, in an AppDomain with its own configuration file (as test runners
        ' make), building it swaps the configuration system and appSettings read back empty.
        Private Shared ReadOnly s_UrlSetting As String = System.Configuration.ConfigurationSettings.AppSettings("VISSysComp.WebReference.VISLicenseWS")

        ''' <summary>
        ''' An explicit shared constructor makes the type initializer run before the first instance
        ''' is created, so s_UrlSetting is filled before MyBase.New runs.
        ''' </summary>
        Shared Sub New()
        End Sub

        Public Sub New()
            MyBase.New
            Dim urlSetting As String = s_UrlSetting
            ' Only a missing key (Nothing) falls back to the default; any value that is present,
            ' even an empty one, becomes the Url as is.
            If (Not (urlSetting) Is Nothing) Then
                Me.Url = (urlSetting & "")
            Else
                Me.Url = "http://203.0.113.10/Ws/VISLicenseWS.asmx"
            End If
        End Sub
        
        ''' <summary>
        ''' The request carries this SOAPAction, and with the Wrapped style the argument is sent
        ''' inside an element named after the method.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VISLicenseWS/VISLicenseWS/RegisterOnline", RequestNamespace:="http://tempuri.org/VISLicenseWS/VISLicenseWS", ResponseNamespace:="http://tempuri.org/VISLicenseWS/VISLicenseWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterOnline(ByVal GenericText As String) As String
            ' Invoke sends the arguments in parameter order; element 0 of the result holds the
            ' service's return value.
            Dim results() As Object = Me.Invoke("RegisterOnline", New Object() {GenericText})
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Returns at once; the callback fires on completion, and EndRegisterOnline then yields the
        ''' string or rethrows the call's failure.
        ''' </summary>
        Public Function BeginRegisterOnline(ByVal GenericText As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("RegisterOnline", New Object() {GenericText}, callback, asyncState)
        End Function
        
        Public Function EndRegisterOnline(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/VISLicenseWS/VISLicenseWS/TestConnectivity", RequestNamespace:="http://tempuri.org/VISLicenseWS/VISLicenseWS", ResponseNamespace:="http://tempuri.org/VISLicenseWS/VISLicenseWS", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestConnectivity() As String
            ' An upper bound of -1 makes an empty array, because this operation takes no
            ' arguments.
            Dim results() As Object = Me.Invoke("TestConnectivity", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Function BeginTestConnectivity(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TestConnectivity", New Object(-1) {}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Accepts only an IAsyncResult from BeginTestConnectivity on this same proxy.
        ''' </summary>
        Public Function EndTestConnectivity(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
    End Class
    
End Namespace
