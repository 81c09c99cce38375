Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Web.Services.WebServiceAttribute(Namespace:="http://example.org/chatservice/")> _
Class ChatService : Implements IChatService

    Public Sub SendMessage(ByVal msg As WseChatLibrary.ChatMessage) Implements WseChatLibrary.IChatService.SendMessage
        ' Writes to the console of the hosting process; nothing is returned to the sender.
        Console.WriteLine("{0}: {1}", msg.Username, msg.Message)
    End Sub
End Class

''' <summary>
''' Public fields let XML serialization carry both values in the message.
''' </summary>
Public Class ChatMessage
    Public Username As String
    Public Message As String
End Class
