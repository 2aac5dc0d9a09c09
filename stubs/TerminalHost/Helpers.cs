// Stand-in for the terminal host's connection (Travelport.Smartpoint.Helpers): the factory it talks
// through and the signed-on user's active work area. The host side sets the sign-on and area.
namespace Travelport.Smartpoint.Helpers
{
    public class Connection
    {
        public object CommunicationFactory { get; set; } = new Travelport.TravelData.Factory.GalileoDesktopFactory();
        public HostUserSettings HostUserSettings { get; } = new HostUserSettings();
    }

    public class HostUserSettings
    {
        public HostSession CurrentSession { get; } = new HostSession();
    }

    public class HostSession
    {
        public HostArea ActiveArea { get; } = new HostArea();
    }

    public class HostArea
    {
        public string SignOnIdentifier { get; set; } = string.Empty;
        public string Name { get; set; } = "A";
    }
}
