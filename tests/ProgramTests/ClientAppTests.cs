/*
 * Runs the service and ClientApp side by side and checks that a transaction reaches the client by
 * both routes the service offers: a line typed on the service's input and a call to its callback
 * endpoint.
 */
using StockServiceLibrary;
using Xunit;

public class ClientAppTests
{
    [Fact]
    public void PrintsTransactionsThatTheServicePushes()
    {
        using (var service = new RunningProgram("StockTransactionService.exe"))
        {
            // The service prints each endpoint address once its host is open, so this waits until
            // the callback endpoint is listening.
            service.WaitFor("StockTransactionCallback");
            using (var client = new RunningProgram("ClientApp.exe"))
            {
                client.Input.WriteLine();
                service.WaitFor("A client asked for transactions");

                service.Input.WriteLine("ABC 5");
                client.WaitFor("ABC 5");

                var callbackClient = new StockTransactionCallbackClient();
                callbackClient.SendTransaction(new StockTransaction { ProductCode = "XYZ", TransactionQuantity = 7 });
                callbackClient.Close();
                client.WaitFor("XYZ 7");
            }
        }
    }
}
