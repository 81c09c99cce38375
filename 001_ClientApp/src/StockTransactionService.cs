using System.CodeDom.Compiler;
using System.Runtime.Serialization;
using System.ServiceModel;

[ServiceContract(ConfigurationName = "IStockTransactionService", CallbackContract = typeof(IStockTransactionServiceCallback))]
[GeneratedCode("System.ServiceModel", "4.0.0.0")]
public interface IStockTransactionService
{
    [OperationContract(IsOneWay = true, Action = "http://tempuri.org/IStockTransactionService/StartSendingTransactions")]
    void StartSendingTransactions();
}

namespace StockServiceLibrary
{
    [DataContract]
    [GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
    public class StockTransaction
    {
        [DataMember]
        public string ProductCode { get; set; }

        [DataMember]
        public int TransactionQuantity { get; set; }
    }
}
