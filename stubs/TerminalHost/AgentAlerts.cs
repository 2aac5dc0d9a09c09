// Stand-in for the terminal host's agent alerts (Travelport.Smartpoint.Helpers.AgentAlerts): a
// pushed message is written to the console, where the host would show it to the agent.
using System;

namespace Travelport.Smartpoint.Helpers.AgentAlerts
{
    public enum MessageContentTypeEnum
    {
        Text
    }

    public enum MessageTypeEnum
    {
        Informational
    }

    public class AgentAlertMessage
    {
        public string Source { get; set; }
        public string SummaryMessage { get; set; }
        public MessageContentTypeEnum ContentType { get; set; }
        public MessageTypeEnum MessageType { get; set; }
    }

    public class AgentAlertsHelper
    {
        public static AgentAlertsHelper Instance { get; } = new AgentAlertsHelper();

        public void PushMessage(AgentAlertMessage message, bool option1, bool option2)
        {
            Console.WriteLine("[host] agent alert ({0}) {1}: {2}", message.MessageType, message.Source, message.SummaryMessage);
        }
    }
}
