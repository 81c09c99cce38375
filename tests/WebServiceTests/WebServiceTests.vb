' The services are created as the ASMX host creates them, and what they write to the console is
' captured. One class, so that no two tests swap the console at once.
Public Class WebServiceTests

    Private Shared Function ConsoleOutputOf(ByVal action As Action) As String
        Dim original As TextWriter = Console.Out
        Dim output As New StringWriter()
        Console.SetOut(output)
        Try
            action()
        Finally
            ' Restoring in Finally puts the real console back even when the action throws, so a
            ' failing test cannot leave later tests writing into a dead StringWriter.
            Console.SetOut(original)
        End Try
        Return output.ToString()
    End Function

    <Fact>
    Public Sub ChatManagerServiceListsTheAddressesStillRegistered()
        Dim service As New WseChatLibrary.ChatManagerService()
        service.Register("http://localhost/peer1")
        service.Register("http://localhost/peer2")
        service.Unregister("http://localhost/peer1")

        Dim addresses As List(Of String) = service.GetAddresses()
        Assert.Contains("http://localhost/peer2", addresses)
        Assert.DoesNotContain("http://localhost/peer1", addresses)
    End Sub

    <Fact>
    Public Sub ChatManagerServiceKeepsAnAddressRegisteredTwiceOnce()
        Dim service As New WseChatLibrary.ChatManagerService()
        service.Register("http://localhost/twice")
        service.Register("http://localhost/twice")
        Assert.Single(service.GetAddresses(), "http://localhost/twice")
    End Sub

    <Fact>
    Public Sub ChatServiceWritesTheUserAndTheMessage()
        ' ChatService is looked up by its name in the assembly that defines IChatService and
        ' created with Activator, then used only through the interface.
        Dim serviceType As Type = GetType(WseChatLibrary.IChatService).Assembly.GetType("WseChatLibrary.ChatService")
        Dim service As WseChatLibrary.IChatService = Activator.CreateInstance(serviceType)
        Dim msg As New WseChatLibrary.ChatMessage With {.Username = "ann", .Message = "hello"}

        Assert.Equal("ann: hello" & Environment.NewLine, ConsoleOutputOf(Sub() service.SendMessage(msg)))
    End Sub

    <Fact>
    Public Sub MathServiceWritesEachOperation()
        Dim service As New ServiceLibrary.MathService()
        Dim output As String = ConsoleOutputOf(
            Sub()
                service.Add(4, 5)
                service.Subtract(4, 5)
                service.Multiply(4, 5)
                ' The expected text is "1 / 0 = Infinity", so Divide must use floating-point
                ' division and print the result rather than throw.
                service.Divide(1, 0)
                ' Expected "-7 % 3 = -1": the remainder takes the dividend's sign, because -7 = -2
                ' * 3 + (-1).
                service.Mod(-7, 3)
            End Sub)

        ' The trailing empty string adds a final newline, matching the newline written after the
        ' last operation.
        Assert.Equal(String.Join(Environment.NewLine, "4 + 5 = 9", "4 - 5 = -1", "4 * 5 = 20",
                                 "1 / 0 = Infinity", "-7 % 3 = -1", ""), output)
    End Sub
End Class
