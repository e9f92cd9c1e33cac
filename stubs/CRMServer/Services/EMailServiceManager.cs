// Stand-in of the CRM server (Torvozo.Services): the cash desk's mail settings, from the [EMail]
// section of CRMServer.ini.
using System.Linq;

namespace Torvozo.Services
{
    public class EMailConfigurationView
    {
        public string SmtpServer { get; set; }
        public string Sender { get; set; }
    }

    public class EMailServiceManager
    {
        public static readonly EMailServiceManager MyInstance = new EMailServiceManager();

        public EMailConfigurationView GetEMailConfiguration()
        {
            EMailConfigurationView configuration = new EMailConfigurationView();
            foreach (var line in ServerData.Section("EMail"))
            {
                if (line.Key == "SmtpServer") configuration.SmtpServer = line.Value;
                if (line.Key == "Sender") configuration.Sender = line.Value;
            }
            return configuration;
        }
    }
}
