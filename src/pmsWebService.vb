Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace com.telsavia
    ''' <summary>
    ''' Web-reference proxy of the SMS/OTP SOAP service that xmlUtility calls. Its address is the
    ''' library setting pmsWebServiceUrl.
    ''' </summary>
    <WebServiceBinding(Name:="pmsWebServiceSoap", [Namespace]:="http://tempuri.org/")> _
    Partial Public Class pmsWebService
        Inherits SoapHttpClientProtocol

        Public Sub New()
            ' The address is read from the setting when the proxy is built. Changing Url
            ' afterwards redirects the calls made through that instance.
            Me.Url = My.Settings.pmsWebServiceUrl
        End Sub

        <SoapDocumentMethod("http://tempuri.org/asWSSendClientSMS_NEW", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function asWSSendClientSMS_NEW(ByVal licenceNo As String, ByVal mobileNo As String, ByVal smsText As String, ByVal senderName As String) As String
            ' Invoke sends a wrapped document-literal request with the arguments in this array
            ' order, so the order must match the service's parameters. The first result element is
            ' returned as a String.
            Dim results() As Object = Me.Invoke("asWSSendClientSMS_NEW", New Object() {licenceNo, mobileNo, smsText, senderName})
            Return CType(results(0), String)
        End Function

        <SoapDocumentMethod("http://tempuri.org/asGetOTP", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function asGetOTP(ByVal partyReg As String, ByVal verificationCode As String, ByVal situationForOTP As String, ByVal computerName As String, ByVal sourceOperator As String) As String
            ' This follows the same pattern with five arguments. A SOAP fault from the service
            ' surfaces as an exception from Invoke, not as a returned string.
            Dim results() As Object = Me.Invoke("asGetOTP", New Object() {partyReg, verificationCode, situationForOTP, computerName, sourceOperator})
            Return CType(results(0), String)
        End Function
    End Class
End Namespace
