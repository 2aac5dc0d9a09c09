// Stand-in for the terminal host's desktop connection factory (Travelport.TravelData.Factory):
// the name of the connection the terminal uses.
using System;

namespace Travelport.TravelData.Factory
{
    public class GalileoDesktopFactory
    {
        public string ConnectionName { get; set; } = Environment.MachineName;
    }
}
