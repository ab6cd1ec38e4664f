namespace Controllers.DataServiceReference {
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(ConfigurationName="DataServiceReference.IControllerDataService")]
    public interface IControllerDataService {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IControllerDataService/GetGroupStatus", ReplyAction="http://tempuri.org/IControllerDataService/GetGroupStatusResponse")]
        Dali.Data.Compact.GroupStatus[] GetGroupStatus(int siteId, string[] groupCodes);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://tempuri.org/IControllerDataService/GetGroupStatus", ReplyAction="http://tempuri.org/IControllerDataService/GetGroupStatusResponse")]
        System.IAsyncResult BeginGetGroupStatus(int siteId, string[] groupCodes, System.AsyncCallback callback, object asyncState);
        
        Dali.Data.Compact.GroupStatus[] EndGetGroupStatus(System.IAsyncResult result);
    }
}
