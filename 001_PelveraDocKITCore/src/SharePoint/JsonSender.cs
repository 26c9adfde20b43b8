using System.Collections.Generic;
using System.Net;
using Newtonsoft.Json.Linq;

namespace Pelvera.DocKIT.Core.SharePoint
{
    /// <summary>
    /// Builds the REST body that creates an alert on a list for the signed-in user.
    /// </summary>
    public static class JsonSender
    {
        public static string CreateJSonAlert(Dictionary<string, string> result, CookieContainer cookies, string url, string alertTitle, string alertDeliveryChannel, string alertEventType, string alertAlwaysNotify, string alertFreq, string day, string time)
        {
            var information = new JObject
            {
                ["__metadata"] = new JObject { ["type"] = "SP.AlertCreationInformation" },
                ["Title"] = alertTitle,
                ["AlertType"] = 1,
                ["DeliveryChannels"] = alertDeliveryChannel,
                ["EventType"] = alertEventType,
                ["AlwaysNotify"] = alertAlwaysNotify,
                ["AlertFrequency"] = alertFreq,
            };
            // A daily or weekly alert is sent at the given day and time.
            if (!string.IsNullOrWhiteSpace(time))
                information["AlertTime"] = string.IsNullOrWhiteSpace(day) ? time : day + " " + time;
            return new JObject { ["alertCreationInformation"] = information }.ToString();
        }

        public static string SetAlertFilter(Dictionary<string, string> result, string alertFilter, string jsonAlert)
        {
            var alert = JObject.Parse(jsonAlert);
            alert["alertCreationInformation"]["Filter"] = alertFilter;
            return alert.ToString();
        }
    }
}
