/*
 * Console client that opens a duplex connection to the stock transaction service, asks it to start
 * sending, then prints each transaction the service pushes back.
 */
using System;
using System.ServiceModel;

namespace ClientApp
{
    class Program
    {
        static void Main(string[] args)
        {
            Console.WriteLine("İşlemlere başlamak için bir tuşa basınız.");
            Console.ReadLine();

            var callbackHandler = new CallbackHandler();
            // Wrapping the handler lets the service's one-way callbacks reach it.
            var instanceContext = new InstanceContext(callbackHandler);
            var stockTransactionServiceClient = new StockTransactionServiceClient(instanceContext);
            stockTransactionServiceClient.StartSendingTransactions();

            Console.WriteLine("Çıkmak için bir tuşa basınız.");
            // Waiting here keeps the process alive so callbacks can still arrive.
            Console.ReadLine();
        }
    }

    class CallbackHandler : IStockTransactionServiceCallback
    {
        public void SendTransaction(StockServiceLibrary.StockTransaction transaction)
        {
            Console.WriteLine("{0} {1}", transaction.ProductCode, transaction.TransactionQuantity.ToString());
        }
    }
}
