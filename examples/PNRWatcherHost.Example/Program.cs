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
/// input; a line that begins with # is a host event instead (see HostEvent). When standard input
/// ends the main window closes. The booking file the host would hold is the file named by
/// HOST_BOOKING_FILE.
/// </summary>
static class Program
{
    static int Main(string[] args)
    {
        if (args.Length != 3)
        {
            Console.Error.WriteLine("usage: PNRWatcherHost.Example config.xml SON AREA  (entries on standard input; host events:");
            Console.Error.WriteLine("  #signon SON AREA, #emulate SON AREA, #area AREA, #connection, #activate, #response)");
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
        HostEvent(new[] { "signon", args[1], args[2] });

        string line;
        while ((line = Console.ReadLine()) != null)
        {
            if (line.StartsWith("#"))
            {
                HostEvent(line.Substring(1).Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries));
                continue;
            }
            var entry = new TerminalEventArgs(line);
            Step("> " + line, () => CoreHelper.Instance.TerminalCommunication.RaiseTerminalPreSend(entry));
            Console.WriteLine("  handled: {0}, entry left: \"{1}\"", entry.Handled, entry.TerminalEntry);
        }
        Step("main window closing", UIHelper.Instance.SmartpointWindows[0].RaiseClosing);
        return 0;
    }

    /// <summary>
    /// The host's part for an event: signon or emulate SON AREA sets the active area's sign-on and
    /// name first, area AREA its name; connection, activate and response are raised as they are.
    /// </summary>
    static void HostEvent(string[] words)
    {
        var area = UIHelper.Instance.CurrentTEControl.Connection.HostUserSettings.CurrentSession.ActiveArea;
        string name = words.Length > 0 ? words[0].ToLower() : "";
        if ((name == "signon" || name == "emulate") && words.Length == 3)
        {
            area.SignOnIdentifier = words[1];
            area.Name = words[2];
            if (name == "signon")
                Step("sign-on " + words[1] + " in area " + words[2], CoreHelper.Instance.RaiseUserSignedOn);
            else
                Step("emulation " + words[1] + " in area " + words[2], CoreHelper.Instance.RaiseUserEmulated);
        }
        else if (name == "area" && words.Length == 2)
        {
            area.Name = words[1];
            Step("work area " + words[1], CoreHelper.Instance.RaiseWorkareaChanged);
        }
        else if (name == "connection" && words.Length == 1)
            Step("connection changed", UIHelper.Instance.RaiseTerminalConnectionChanged);
        else if (name == "activate" && words.Length == 1)
            Step("terminal window activated", UIHelper.Instance.RaiseTerminalWindowActivated);
        else if (name == "response" && words.Length == 1)
            Step("response received", CoreHelper.Instance.RaiseReceiveResponseInTE);
        else
            Console.WriteLine("unknown host event: #{0}", string.Join(" ", words));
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
