// Stand-in for the terminal host's plug-in base types (Travelport.Smartpoint.Common): the class a
// plug-in derives from and the attribute that describes it. The host finds the subclass, makes one
// and calls Execute.
using System;

namespace Travelport.Smartpoint.Common
{
    public abstract class HostPlugin
    {
        public abstract void Execute();
    }

    [AttributeUsage(AttributeTargets.Class)]
    public class SmartPointPluginAttribute : Attribute
    {
        public string Developer { get; set; }
        public string Company { get; set; }
        public string Description { get; set; }
        public string Version { get; set; }
        public string Build { get; set; }
    }
}
