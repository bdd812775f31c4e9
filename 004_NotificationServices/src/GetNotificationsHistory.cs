/*
 * Asks a remote SOAP web method for one subscriber's notification history over a date range,
 * either synchronously or through a Begin/End asynchronous pair. The constructor fixes the
 * endpoint once for each instance. Both call paths send the same four arguments in the same order.
 * Both unpack the same three-part reply: a success flag, then the history data set, then the
 * exception data set. An asynchronous call must be finished with End on the same instance to get
 * the data sets.
 */
namespace NotificationServices {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    using System.Data;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="GetNotificationsHistorySoap", Namespace="http://tempuri.org/")]
    public class GetNotificationsHistory : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        public GetNotificationsHistory() {
            // Only a missing key selects the local-machine default; any value that is present,
            // such as a host and port like server:8080, goes between the scheme and the fixed
            // service path.
            string urlSetting = System.Configuration.ConfigurationSettings.AppSettings["WebServer"];
            if ((urlSetting == null)) {
                this.Url = "http://localhost/NotificationFrameworkWeb/NotificationServices/NotificationHistoryServic" +
                    "e.asmx";
            }
            else {
                this.Url = ("http://" + 
                            (urlSetting + "/NotificationFrameworkWeb/NotificationServices/NotificationHistoryServic" +
                            "e.asmx"));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetNotificationHistory", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool GetNotificationHistory(string subscriberId, string fromSearchDate, string toSearchDate, int utcOffsetDiff, out System.Data.DataSet historySet, out System.Data.DataSet exceptionSet) {
            // Invoke sends the arguments by position, so their order must match the server
            // method's parameters.
            object[] results = this.Invoke("GetNotificationHistory", new object[] {
                        subscriberId,
                        fromSearchDate,
                        toSearchDate,
                        utcOffsetDiff});
            // The reply array holds the return value at index 0 and the out parameters after it in
            // declaration order.
            historySet = ((System.Data.DataSet)(results[1]));
            exceptionSet = ((System.Data.DataSet)(results[2]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginGetNotificationHistory(string subscriberId, string fromSearchDate, string toSearchDate, int utcOffsetDiff, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetNotificationHistory", new object[] {
                        subscriberId,
                        fromSearchDate,
                        toSearchDate,
                        utcOffsetDiff}, callback, asyncState);
        }
        
        public bool EndGetNotificationHistory(System.IAsyncResult asyncResult, out System.Data.DataSet historySet, out System.Data.DataSet exceptionSet) {
            // Waits for the call started by BeginGetNotificationHistory to finish, and any fault
            // from that call is thrown here.
            object[] results = this.EndInvoke(asyncResult);
            historySet = ((System.Data.DataSet)(results[1]));
            exceptionSet = ((System.Data.DataSet)(results[2]));
            return ((bool)(results[0]));
        }
    }
}
