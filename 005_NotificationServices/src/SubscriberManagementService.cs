/*
 * Calls a remote SOAP subscriber-management service, with each operation offered as a blocking
 * call and as a Begin/End pair over the same wire method. Every call packs its inputs into an
 * object array in parameter order and gets back a result array. In that array, index 0 is always
 * the boolean return value and the out values follow in declared order. The DataSet error output
 * is the only channel for error details. The endpoint address is fixed once in the constructor,
 * and every call on the instance goes to that address.
 */
namespace NotificationServices {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;
    using System.Web.Services.Protocols;
    using System.Web.Services;
    using System.ComponentModel;
    using System.Data;
    
    /// <summary>
    /// Inherits Invoke, BeginInvoke and EndInvoke from SoapHttpClientProtocol, which serialize the
    /// arguments and send them to Url. Because of DebuggerStepThrough, the debugger steps over
    /// these methods.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="SubscriberManagementServiceSoap", Namespace="http://tempuri.org/")]
    public class SubscriberManagementService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        public SubscriberManagementService() {
            // AppSettings returns null when the WebServer key is absent. Only that case falls back
            // to localhost; a blank value is used as given.
            string webServerFromConfig = System.Configuration.ConfigurationSettings.AppSettings["WebServer"];
            if (webServerFromConfig == null)
                webServerFromConfig = "localhost";
            this.Url = "http://" + webServerFromConfig + "/NotificationFrameworkWeb/NotificationServices/SubscriptionManagement.asmx";
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/AddNewUser", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool AddNewUser(string subscriberId, out System.Data.DataSet errorSet) {
            // The string passed to Invoke must match the method name in the SoapDocumentMethod
            // attribute, and the array order must match the service's parameter order.
            object[] results = this.Invoke("AddNewUser", new object[] {
                        subscriberId});
            // The out value is assigned before the return. A null element stays null, but unboxing
            // a null results[0] to bool would throw.
            errorSet = ((System.Data.DataSet)(results[1]));
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// This starts the request without blocking. The returned IAsyncResult must later be passed
        /// to EndAddNewUser to collect the outputs.
        /// </summary>
        public System.IAsyncResult BeginAddNewUser(string subscriberId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("AddNewUser", new object[] {
                        subscriberId}, callback, asyncState);
        }
        
        /// <summary>
        /// EndInvoke waits for completion if needed, and it raises any SOAP fault here rather than
        /// in the Begin call.
        /// </summary>
        public bool EndAddNewUser(System.IAsyncResult asyncResult, out System.Data.DataSet errorSet) {
            object[] results = this.EndInvoke(asyncResult);
            errorSet = ((System.Data.DataSet)(results[1]));
            return ((bool)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSubscribersList", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool GetSubscribersList(out string[] subscribers, out System.Data.DataSet errorSet) {
            // The empty array sends a request with no parameters. The result has three slots: the
            // return value, subscribers and errorSet.
            object[] results = this.Invoke("GetSubscribersList", new object[0]);
            // The subscriber list can come back null as well as empty, so callers should check
            // before iterating.
            subscribers = ((string[])(results[1]));
            errorSet = ((System.Data.DataSet)(results[2]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginGetSubscribersList(System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetSubscribersList", new object[0], callback, asyncState);
        }
        
        /// <summary>
        /// This uses the same slot layout as GetSubscribersList, so a change to one must be
        /// mirrored in the other.
        /// </summary>
        public bool EndGetSubscribersList(System.IAsyncResult asyncResult, out string[] subscribers, out System.Data.DataSet errorSet) {
            object[] results = this.EndInvoke(asyncResult);
            subscribers = ((string[])(results[1]));
            errorSet = ((System.Data.DataSet)(results[2]));
            return ((bool)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Exists", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool Exists(string subscriber, out System.Data.DataSet errorSet) {
            // The result says whether the subscriber is present. Any error details arrive
            // separately in errorSet.
            object[] results = this.Invoke("Exists", new object[] {
                        subscriber});
            errorSet = ((System.Data.DataSet)(results[1]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginExists(string subscriber, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("Exists", new object[] {
                        subscriber}, callback, asyncState);
        }
        
        public bool EndExists(System.IAsyncResult asyncResult, out System.Data.DataSet errorSet) {
            object[] results = this.EndInvoke(asyncResult);
            errorSet = ((System.Data.DataSet)(results[1]));
            return ((bool)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSubscriptions", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool GetSubscriptions(string subscriberId, out System.Data.DataSet subscriptionSet, out System.Data.DataSet errorSet) {
            // One subscriber id produces two DataSets: the subscriptions go in results[1] and the
            // errors in results[2].
            object[] results = this.Invoke("GetSubscriptions", new object[] {
                        subscriberId});
            subscriptionSet = ((System.Data.DataSet)(results[1]));
            errorSet = ((System.Data.DataSet)(results[2]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginGetSubscriptions(string subscriberId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetSubscriptions", new object[] {
                        subscriberId}, callback, asyncState);
        }
        
        /// <summary>
        /// This unpacks in the same order as GetSubscriptions, with the subscriptions before the
        /// errors.
        /// </summary>
        public bool EndGetSubscriptions(System.IAsyncResult asyncResult, out System.Data.DataSet subscriptionSet, out System.Data.DataSet errorSet) {
            object[] results = this.EndInvoke(asyncResult);
            subscriptionSet = ((System.Data.DataSet)(results[1]));
            errorSet = ((System.Data.DataSet)(results[2]));
            return ((bool)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateDevicesCollection", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool UpdateDevicesCollection(string subscriberId, System.Data.DataSet subscriptionSet, out System.Data.DataSet errorSet) {
            // The subscriptionSet is serialized and sent with the id in this order. Only errorSet
            // comes back, so any changes the service makes are not reflected in the caller's
            // DataSet.
            object[] results = this.Invoke("UpdateDevicesCollection", new object[] {
                        subscriberId,
                        subscriptionSet});
            errorSet = ((System.Data.DataSet)(results[1]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginUpdateDevicesCollection(string subscriberId, System.Data.DataSet subscriptionSet, System.AsyncCallback callback, object asyncState) {
            // This takes the same two arguments, in the same order, as the synchronous
            // UpdateDevicesCollection.
            return this.BeginInvoke("UpdateDevicesCollection", new object[] {
                        subscriberId,
                        subscriptionSet}, callback, asyncState);
        }
        
        public bool EndUpdateDevicesCollection(System.IAsyncResult asyncResult, out System.Data.DataSet errorSet) {
            object[] results = this.EndInvoke(asyncResult);
            errorSet = ((System.Data.DataSet)(results[1]));
            return ((bool)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSubscribersImportance", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool GetSubscribersImportance(string subscriberId, out bool usersImportance, out System.Data.DataSet errorSet) {
            // The boolean return, the importance flag and the errors share one result array. The
            // importance value is unpacked from results[1], separately from the success flag at
            // results[0].
            object[] results = this.Invoke("GetSubscribersImportance", new object[] {
                        subscriberId});
            // This is a second unboxing, so a null value here throws just as a null return value
            // would.
            usersImportance = ((bool)(results[1]));
            errorSet = ((System.Data.DataSet)(results[2]));
            return ((bool)(results[0]));
        }
        
        public System.IAsyncResult BeginGetSubscribersImportance(string subscriberId, System.AsyncCallback callback, object asyncState) {
            return this.BeginInvoke("GetSubscribersImportance", new object[] {
                        subscriberId}, callback, asyncState);
        }
        
        /// <summary>
        /// Pass the IAsyncResult from BeginGetSubscribersImportance here. The outputs are read from
        /// the same slots as in the synchronous version.
        /// </summary>
        public bool EndGetSubscribersImportance(System.IAsyncResult asyncResult, out bool usersImportance, out System.Data.DataSet errorSet) {
            object[] results = this.EndInvoke(asyncResult);
            usersImportance = ((bool)(results[1]));
            errorSet = ((System.Data.DataSet)(results[2]));
            return ((bool)(results[0]));
        }
    }
}
