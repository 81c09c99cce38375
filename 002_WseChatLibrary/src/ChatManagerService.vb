Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

<System.Web.Services.WebService(Namespace:="http://example.org/chatmanager/")>
Public Class ChatManagerService : Implements IChatManagerService

    ''' <summary>
    ''' Shared across all instances of the service, so registrations outlive any single request in
    ''' this process; keyed by the address itself, so each address is held once.
    ''' </summary>
    Shared addresses As New Hashtable

    Public Sub Register(ByVal address As String) Implements WseChatLibrary.IChatManagerService.Register
        SyncLock addresses
            ' Assigning by key rather than calling Add means a repeat registration overwrites the
            ' entry instead of throwing.
            addresses(address) = address
        End SyncLock
    End Sub

    Public Sub Unregister(ByVal address As String) Implements WseChatLibrary.IChatManagerService.Unregister
        SyncLock addresses
            ' Removing an address that was never registered does nothing.
            addresses.Remove(address)
        End SyncLock
    End Sub

    Public Function GetAddresses() As System.Collections.Generic.List(Of String) Implements WseChatLibrary.IChatManagerService.GetAddresses
        Dim addresslist As New List(Of String)
        ' The values are copied under the lock, so callers get a snapshot they can iterate while
        ' other requests change the table.
        SyncLock addresses
            For Each address As String In addresses.Values
                addresslist.Add(address)
            Next
        End SyncLock
        Return addresslist
    End Function
End Class
