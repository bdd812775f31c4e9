/*
 * Stand-in for the notification web application that the NotificationServices proxies (002, 004,
 * 005) call, which cannot be had here. SoapCore serves its three SOAP endpoints at the proxies'
 * paths, with the proxies' operation and parameter names, on 127.0.0.1; the port is the setting
 * Port (command line --Port=N or environment Port, default 8090). All three work on one
 * NotificationStore.
 */
using System.Data;
using System.ServiceModel;
using System.Xml.Serialization;
using NotificationWeb;
using SoapCore;

var builder = WebApplication.CreateBuilder(args);
builder.Services.AddSoapCore();
builder.Services.AddSingleton<NotificationStore>();
builder.Services.AddSingleton<IEventProvider>(services => services.GetRequiredService<NotificationStore>());
builder.Services.AddSingleton<INotificationHistory>(services => services.GetRequiredService<NotificationStore>());
builder.Services.AddSingleton<ISubscriberManagement>(services => services.GetRequiredService<NotificationStore>());
builder.WebHost.UseUrls("http://127.0.0.1:" + (builder.Configuration["Port"] ?? "8090"));
var app = builder.Build();
var endpoints = (IApplicationBuilder)app;
endpoints.UseSoapEndpoint<IEventProvider>("/NotificationFrameworkWeb/notificationServices/NHEventProvider.asmx",
    new SoapEncoderOptions(), SoapSerializer.XmlSerializer, caseInsensitivePath: true);
endpoints.UseSoapEndpoint<INotificationHistory>("/NotificationFrameworkWeb/NotificationServices/NotificationHistoryService.asmx",
    new SoapEncoderOptions(), SoapSerializer.XmlSerializer, caseInsensitivePath: true);
endpoints.UseSoapEndpoint<ISubscriberManagement>("/NotificationFrameworkWeb/NotificationServices/SubscriptionManagement.asmx",
    new SoapEncoderOptions(), SoapSerializer.XmlSerializer, caseInsensitivePath: true);
app.Run();

namespace NotificationWeb
{
    [ServiceContract(Namespace = "http://tempuri.org/")]
    public interface IEventProvider
    {
        [OperationContract(Action = "http://tempuri.org/SubmitToEventProvider")]
        bool SubmitToEventProvider(string eventXml, out DataSet errorSet);
    }

    [ServiceContract(Namespace = "http://tempuri.org/")]
    public interface INotificationHistory
    {
        [OperationContract(Action = "http://tempuri.org/GetNotificationHistory")]
        bool GetNotificationHistory(string subscriberId, string fromSearchDate, string toSearchDate, int utcOffsetDiff, out DataSet historySet, out DataSet exceptionSet);
    }

    [ServiceContract(Namespace = "http://tempuri.org/")]
    public interface ISubscriberManagement
    {
        [OperationContract(Action = "http://tempuri.org/AddNewUser")]
        bool AddNewUser(string subscriberId, out DataSet errorSet);

        [OperationContract(Action = "http://tempuri.org/GetSubscribersList")]
        bool GetSubscribersList(out string[] subscribers, out DataSet errorSet);

        [OperationContract(Action = "http://tempuri.org/Exists")]
        bool Exists(string subscriber, out DataSet errorSet);

        [OperationContract(Action = "http://tempuri.org/GetSubscriptions")]
        bool GetSubscriptions(string subscriberId, out DataSet subscriptionSet, out DataSet errorSet);

        [OperationContract(Action = "http://tempuri.org/UpdateDevicesCollection")]
        bool UpdateDevicesCollection(string subscriberId, [XmlElement("subscriptionSet")] DataSet subscriptionSet, out DataSet errorSet);

        [OperationContract(Action = "http://tempuri.org/GetSubscribersImportance")]
        bool GetSubscribersImportance(string subscriberId, out bool usersImportance, out DataSet errorSet);
    }
}
