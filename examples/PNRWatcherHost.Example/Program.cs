using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Travelport.Smartpoint.Common;
using Travelport.Smartpoint.CommonLibrary.Interfaces;
using Travelport.Smartpoint.Helpers.Core;
using Travelport.Smartpoint.Helpers.UI;

/// <summary>
/// Usage: PNRWatcherHost.Example config.xml SON AREA, then one terminal entry per line on standard
/// input. The booking file the host would hold is the file named by HOST_BOOKING_FILE.
/// </summary>
static class Program
{
    static int Main(string[] args)
    {
        if (args.Length != 3)
        {
            Console.Error.WriteLine("usage: PNRWatcherHost.Example config.xml SON AREA  (entries on standard input)");
            return 2;
        }
        DatabaseHandler.dbFunctions.ConfigLocation = Path.GetFullPath(args[0]);

        // A host finds the plug-in class in the plug-in's assembly and makes one.
        Assembly assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PNRWatcherPlugIn.dll"));
        Type pluginType = assembly.GetTypes().Single(t => t.IsSubclassOf(typeof(HostPlugin)) && !t.IsAbstract);
        var info = pluginType.GetCustomAttribute<SmartPointPluginAttribute>();
        Console.WriteLine("Loaded {0} {1} ({2})", info.Description, info.Version, pluginType.FullName);
        var plugin = (HostPlugin)Activator.CreateInstance(pluginType);

        Step("Execute", plugin.Execute);
        Step("ready", CoreHelper.Instance.RaiseSmartpointReady);
        var area = UIHelper.Instance.CurrentTEControl.Connection.HostUserSettings.CurrentSession.ActiveArea;
        area.SignOnIdentifier = args[1];
        area.Name = args[2];
        Step("sign-on " + args[1] + " in area " + args[2], CoreHelper.Instance.RaiseUserSignedOn);

        string line;
        while ((line = Console.ReadLine()) != null)
        {
            var entry = new TerminalEventArgs(line);
            Step("> " + line, () => CoreHelper.Instance.TerminalCommunication.RaiseTerminalPreSend(entry));
            Console.WriteLine("  handled: {0}, entry left: \"{1}\"", entry.Handled, entry.TerminalEntry);
        }
        return 0;
    }

    /// <summary>
    /// A step that throws is reported and the next one runs.
    /// </summary>
    static void Step(string name, Action action)
    {
        Console.WriteLine(name);
        try
        {
            action();
        }
        catch (Exception ex)
        {
            Console.WriteLine("  failed: {0}: {1}", ex.GetType().Name, ex.Message.Split('\n')[0]);
        }
    }
}
