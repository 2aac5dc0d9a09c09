using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Mono.Data.Sqlite;
using ObvoVia;
using PNRWatcherPlugIn;
using Travelport.Smartpoint.CommonLibrary.Interfaces;
using Travelport.Smartpoint.Helpers;
using Travelport.Smartpoint.Helpers.Core;
using Travelport.Smartpoint.Helpers.UI;
using Travelport.Smartpoint.Plugins;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// The host's events are shared, so one plug-in is loaded and made ready for all the tests: a rules
/// database (ZZ1 in SALES with triggers ER and TTN, ZZ2 in OPS with QEB) and the host's booking
/// (PCC ABC, agent ZZ1).
/// </summary>
public class HostFixture : IDisposable
{
    public readonly string Dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

    public HostFixture()
    {
        Directory.CreateDirectory(Dir);
        using (var c = new SqliteConnection("Data Source=" + Path.Combine(Dir, "PNRWatcher.mdb")))
        {
            c.Open();
            new SqliteCommand("CREATE TABLE rules (ID INTEGER PRIMARY KEY, Triggers TEXT, Enabled bit, department TEXT);" +
                "CREATE TABLE Users (SON TEXT, Department TEXT); INSERT INTO Users VALUES ('ZZ1','SALES'), ('ZZ2','OPS');" +
                "INSERT INTO rules (Triggers, Enabled, department) VALUES ('ER;TTN',1,'SALES'), ('QEB',1,'OPS'), ('XX',0,'OPS');", c).ExecuteNonQuery();
        }
        File.WriteAllText(Path.Combine(Dir, "config.xml"), "<PNRWatcher><DBPath>" + Dir + "</DBPath><RetrieveDelay>0</RetrieveDelay></PNRWatcher>");
        DatabaseHandler.dbFunctions.ConfigLocation = Path.Combine(Dir, "config.xml");
        File.WriteAllText(Path.Combine(Dir, "bf.xml"), "<PNRBFManagement><PNRBFRetrieve><GenPNRInfo><CurAgncyPCC>ABC</CurAgncyPCC></GenPNRInfo></PNRBFRetrieve><SessionInfo><AreaInfoResp><AAAAreaAry><AAAAreaInfo><AgntID>ZZ1</AgntID></AAAAreaInfo></AAAAreaAry></AreaInfoResp></SessionInfo></PNRBFManagement>");
        Environment.SetEnvironmentVariable("HOST_BOOKING_FILE", Path.Combine(Dir, "bf.xml"));
        PluginTests.Area.SignOnIdentifier = "ZZ1";
        new PNRWatcher().Execute();
        // Under Mono the ready handler stops at the connection-name write (WPF) after attaching the handlers.
        try { CoreHelper.Instance.RaiseSmartpointReady(); } catch (FileNotFoundException) { }
    }

    public void Dispose()
    {
        new BFRetrievedActions().Close();
        Environment.SetEnvironmentVariable("HOST_BOOKING_FILE", null);
        Directory.Delete(Dir, true);
    }
}

public class PluginTests : IClassFixture<HostFixture>
{
    public static readonly HostArea Area = UIHelper.Instance.CurrentTEControl.Connection.HostUserSettings.CurrentSession.ActiveArea;

    /// <summary>
    /// Passes the entry to the plug-in as the host does before sending it; shown is what the host
    /// wrote meanwhile.
    /// </summary>
    static TerminalEventArgs Send(string entry, out string shown)
    {
        var args = new TerminalEventArgs(entry);
        var console = Console.Out;
        var output = new StringWriter();
        Console.SetOut(output);
        try { CoreHelper.Instance.TerminalCommunication.RaiseTerminalPreSend(args); }
        finally { Console.SetOut(console); }
        shown = output.ToString();
        return args;
    }

    static string[] Triggers()
    {
        return TriggerManagement.TriggerArray.Cast<TriggerMatrix>().Select(t => t.BasicTrigger).OrderBy(t => t).ToArray();
    }

    static void SignOn(string son)
    {
        Area.SignOnIdentifier = son;
        CoreHelper.Instance.RaiseUserSignedOn();
    }

    [Fact]
    public void ExecuteRemovesStaleConnectionNameFile()
    {
        var file = (string)typeof(ConnectionDetails).GetField("FILENAME", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
        File.WriteAllText(file, "old connection");
        new PNRWatcher().Execute();
        Assert.False(File.Exists(file));
        // And when the main window closes.
        File.WriteAllText(file, "old connection");
        UIHelper.Instance.SmartpointWindows[0].RaiseClosing();
        Assert.False(File.Exists(file));
    }

    [Fact]
    public void SignOnAndEmulationLoadTheUsersTriggers()
    {
        SignOn("ZZ2");
        Assert.Equal(new[] { "QEB" }, Triggers());
        SignOn("ZZ1");
        Assert.Equal(new[] { "ER", "TTN" }, Triggers());
        Area.SignOnIdentifier = "ZZ2";
        CoreHelper.Instance.RaiseUserEmulated();
        Assert.Equal(new[] { "QEB" }, Triggers());
    }

    [Fact]
    public void WorkareaChangeResetsTheFlags()
    {
        SignOn("ZZ1");
        var engine = new BFRetrievedActions();
        Assert.True(engine.isTrigger("TTN"));
        Globals.InternalCancelTransmit = true;
        Area.Name = "B";
        CoreHelper.Instance.RaiseWorkareaChanged();
        Area.Name = "A";
        Assert.False(engine.TriggerFound);
        Assert.False(engine.cancelTransmit);
    }

    [Fact]
    public void PluginCommandsAreHandledAndCleared()
    {
        SignOn("ZZ2");
        string shown;
        // Reloads the triggers of the signed-on user (RESETPNRWATCHER below reloads the booking's agent's).
        var args = Send("ResetPNRWatcherPlugIn", out shown);
        Assert.True(args.Handled);
        Assert.Equal("", args.TerminalEntry);
        Assert.Contains("entry line cleared", shown);
        Assert.Equal(new[] { "QEB" }, Triggers());

        // Reloads on a thread of its own, which ends by clearing the cancel flag.
        Globals.InternalCancelTransmit = true;
        args = Send("RESETPNRWATCHER", out shown);
        Assert.True(args.Handled);
        Assert.Equal("", args.TerminalEntry);
        Assert.Contains("entry line cleared", shown);
        Assert.True(SpinWait.SpinUntil(() => !Globals.InternalCancelTransmit, 10000));
        Assert.Equal(new[] { "ER", "TTN" }, Triggers());

        // The trigger list is shown in a message box, closed here.
        string caption = null;
        var timer = new System.Windows.Forms.Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            var box = Application.OpenForms.Cast<Form>().FirstOrDefault();
            if (box != null) { caption = box.Text; box.Close(); }
        };
        timer.Start();
        args = Send("trigpnrwatcher", out shown);
        timer.Dispose();
        Assert.Equal("PNR Watcher Triggers", caption);
        Assert.True(args.Handled);
        Assert.Equal("", args.TerminalEntry);
        Assert.Contains("entry line cleared", shown);
    }

    [Theory]
    [InlineData("SEM/ABC+ER")] // holds a trigger, but SEM/ entries are passed on untouched
    [InlineData("TTNX")]
    public void OtherEntriesAreLeftAlone(string entry)
    {
        SignOn("ZZ1");
        string shown;
        var args = Send(entry, out shown);
        Assert.False(args.Handled);
        Assert.Equal(entry, args.TerminalEntry);
        Assert.Equal("", shown);
    }
}
