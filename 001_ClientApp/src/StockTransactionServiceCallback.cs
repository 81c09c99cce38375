using StockServiceLibrary;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.ServiceModel;

[GeneratedCode("System.ServiceModel", "4.0.0.0")]
[DebuggerStepThrough()]
public class StockTransactionCallbackClient : ClientBase<IStockTransactionCallback>, IStockTransactionCallback
{
    public StockTransactionCallbackClient()
    {
    }

    public StockTransactionCallbackClient(string endpointConfigurationName)
        : base(endpointConfigurationName)
    {
    }

    public StockTransactionCallbackClient(string endpointConfigurationName, string remoteAddress)
        : base(endpointConfigurationName, remoteAddress)
    {
    }

    public StockTransactionCallbackClient(string endpointConfigurationName, EndpointAddress remoteAddress)
        : base(endpointConfigurationName, remoteAddress)
    {
    }

    public StockTransactionCallbackClient(System.ServiceModel.Channels.Binding binding, EndpointAddress remoteAddress)
        : base(binding, remoteAddress)
    {
    }

    public void SendTransaction(StockTransaction transaction)
    {
        Channel.SendTransaction(transaction);
    }
}

[ServiceContract(ConfigurationName = "IStockTransactionCallback")]
[GeneratedCode("System.ServiceModel", "4.0.0.0")]
public interface IStockTransactionCallback
{
    [OperationContract(IsOneWay = true, Action = "http://tempuri.org/IStockTransactionCallback/SendTransaction")]
    void SendTransaction(StockTransaction transaction);
}

[GeneratedCode("System.ServiceModel", "4.0.0.0")]
public interface IStockTransactionServiceCallback
{
    [OperationContract(IsOneWay = true, Action = "http://tempuri.org/IStockTransactionService/SendTransaction")]
    void SendTransaction(StockTransaction transaction);
}
