// Stand-in for the stock transaction server, which cannot be had here: a self-hosted WCF service
// that opens the endpoints named in ClientApp's App.config (it runs with a copy of that file),
// keeps the callback channel of each client that calls StartSendingTransactions, and pushes to
// them every transaction sent to its IStockTransactionCallback endpoint or typed on its input as
// "PRODUCTCODE QUANTITY". It ends on an empty line or at the end of input.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.ServiceModel;
using System.ServiceModel.Configuration;
using StockServiceLibrary;

[ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Multiple)]
class StockTransactionService : IStockTransactionService, IStockTransactionCallback
{
    readonly List<IStockTransactionServiceCallback> callbacks = new List<IStockTransactionServiceCallback>();

    public void StartSendingTransactions()
    {
        lock (callbacks)
            callbacks.Add(OperationContext.Current.GetCallbackChannel<IStockTransactionServiceCallback>());
        Console.WriteLine("A client asked for transactions");
    }

    public void SendTransaction(StockTransaction transaction)
    {
        lock (callbacks)
            foreach (var callback in callbacks.ToArray())
            {
                try
                {
                    callback.SendTransaction(transaction);
                }
                catch (Exception)
                {
                    // The client has gone away.
                    callbacks.Remove(callback);
                }
            }
    }

    static void Main()
    {
        var service = new StockTransactionService();
        var host = new ServiceHost(service);
        var client = (ClientSection)ConfigurationManager.GetSection("system.serviceModel/client");
        foreach (ChannelEndpointElement endpoint in client.Endpoints)
            host.AddServiceEndpoint(endpoint.Contract, new NetTcpBinding(endpoint.BindingConfiguration), endpoint.Address);
        host.Open();
        foreach (var endpoint in host.Description.Endpoints)
            Console.WriteLine("Listening on {0}", endpoint.Address);

        string line;
        while (!string.IsNullOrEmpty(line = Console.ReadLine()))
        {
            var parts = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            service.SendTransaction(new StockTransaction { ProductCode = parts[0], TransactionQuantity = int.Parse(parts[1]) });
        }
        host.Close();
    }
}
