/*
 * Wraps a single SOAP operation in a client proxy. The constructor fixes the endpoint URL once,
 * from application settings. The synchronous method and the Begin/End pair send the same request.
 * Both read the response array the same way: the success flag is at index 0 and the error data set
 * is at index 1.
 */
namespace NotificationServices {
    using System.Diagnostics;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System.Data;


    [System.Web.Services.WebServiceBindingAttribute(Name = "NHEventProviderSoap", Namespace = "http://tempuri.org/")]
    [DebuggerStepThroughAttribute()]
    [DesignerCategoryAttribute("code")]
    public class NHEventProvider : SoapHttpClientProtocol {

        public NHEventProvider() {
            string urlSetting = System.Configuration.ConfigurationSettings.AppSettings["WebServer"];
            if ((urlSetting == null)) {
                urlSetting = "localhost";
            }
            this.Url = ("http://" + (urlSetting + "/NotificationFrameworkWeb/notificationServices/NHEventProvider.asmx"));
        }

        [SoapDocumentMethodAttribute("http://tempuri.org/SubmitToEventProvider", RequestNamespace = "http://tempuri.org/", ResponseNamespace = "http://tempuri.org/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool SubmitToEventProvider(string eventXml, out System.Data.DataSet errorSet) {
            // Invoke returns the response values in declared order: the return value first, then
            // each out parameter.
            object[] results = this.Invoke("SubmitToEventProvider", new object[] {
                        eventXml});
            errorSet = ((System.Data.DataSet)(results[1]));
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// The caller must pass the returned IAsyncResult to EndSubmitToEventProvider to obtain the
        /// flag and error set.
        /// </summary>
        public System.IAsyncResult BeginSubmitToEventProvider(string eventXml, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("SubmitToEventProvider", new object[] {
                        eventXml}, callback, asyncState);
        }
        
        public bool EndSubmitToEventProvider(System.IAsyncResult asyncResult, out System.Data.DataSet errorSet) {
            // EndInvoke waits for completion if needed, then yields the same array layout as the
            // synchronous call.
            object[] results = this.EndInvoke(asyncResult);
            errorSet = ((System.Data.DataSet)(results[1]));
            return ((bool)(results[0]));
        }
    }
}
