' Declares the service contract: a binding claiming WS-I Basic Profile 1.1 conformance, and five
' web methods, each marked one-way so the caller gets no reply. Results exist only in the
' implementation's console output.
Imports System.Web.Services
Imports System.Web.Services.Protocols

<WebServiceBinding(Name:="MathServiceBinding", Namespace:="http://example.org/math", ConformsTo:=WsiProfiles.BasicProfile1_1, EmitConformanceClaims:=True)> _
Public Interface IMathService
    <WebMethod()> _
    <SoapDocumentMethod(OneWay:=True)> _
    Sub Add(ByVal x As Double, ByVal y As Double)

    ''' <summary>
    ''' Attribute order and line splitting differ between members but have no effect on the
    ''' contract.
    ''' </summary>
    <SoapDocumentMethod(OneWay:=True), WebMethod()> _
    Sub Subtract(ByVal x As Double, ByVal y As Double)

    <WebMethod(), SoapDocumentMethod(OneWay:=True)> _
    Sub Multiply(ByVal x As Double, ByVal y As Double)

    <WebMethod()> _
    <SoapDocumentMethod(OneWay:=True)> _
    Sub Divide(ByVal x As Double, ByVal y As Double)

    <SoapDocumentMethod(OneWay:=True), WebMethod()> _
    Sub [Mod](ByVal x As Double, ByVal y As Double)

End Interface
