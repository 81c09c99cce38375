using System.CodeDom.Compiler;
using System.Diagnostics;
using System.ServiceModel;
using System.ServiceModel.Channels;

[GeneratedCode("System.ServiceModel", "4.0.0.0")]
[DebuggerStepThrough()]
public class StockTransactionServiceClient : DuplexClientBase<IStockTransactionService>, IStockTransactionService
{
    public StockTransactionServiceClient(InstanceContext callbackInstance) : base(callbackInstance)
    {
    }

    public StockTransactionServiceClient(InstanceContext callbackInstance, string endpointConfigurationName) : base(callbackInstance, endpointConfigurationName)
    {
    }

    public StockTransactionServiceClient(InstanceContext callbackInstance, string endpointConfigurationName, string remoteAddress) : base(callbackInstance, endpointConfigurationName, remoteAddress)
    {
    }

    public StockTransactionServiceClient(InstanceContext callbackInstance, string endpointConfigurationName, EndpointAddress remoteAddress) : base(callbackInstance, endpointConfigurationName, remoteAddress)
    {
    }

    public StockTransactionServiceClient(InstanceContext callbackInstance, Binding binding, EndpointAddress remoteAddress) : base(callbackInstance, binding, remoteAddress)
    {
    }

    public void StartSendingTransactions()
    {
        base.Channel.StartSendingTransactions();
    }
}
