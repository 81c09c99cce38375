Imports System.Web.Services

''' <summary>
''' The binding's namespace matches the one on ChatManagerService's WebService attribute, which ties
''' the class to this contract.
''' </summary>
<System.Web.Services.WebServiceBindingAttribute(ConformsTo:=WsiProfiles.BasicProfile1_1, EmitConformanceClaims:=True, Name:="ChatManagerService", Namespace:="http://example.org/chatmanager/")> _
Interface IChatManagerService
    <WebMethodAttribute()> _
    Sub Register(ByVal address As String)
    <WebMethodAttribute()> _
    Sub Unregister(ByVal address As String)
    <WebMethodAttribute()> _
    Function GetAddresses() As Collections.Generic.List(Of String)
End Interface

''' <summary>
''' The namespace matches the ChatService attribute, tying that class to this binding.
''' </summary>
<System.Web.Services.WebServiceBindingAttribute(ConformsTo:=WsiProfiles.BasicProfile1_1, EmitConformanceClaims:=True, Name:="ChatService", Namespace:="http://example.org/chatservice/")> _
Public Interface IChatService
    <WebMethodAttribute()> _
    Sub SendMessage(ByVal msg As ChatMessage)
End Interface
