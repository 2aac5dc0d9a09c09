// Stand-in for the terminal host's window helpers (Travelport.Smartpoint.Helpers.UI): the current
// terminal control, the main windows, and what the host shows in the terminal, written here to
// the console.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Documents;
using Travelport.Smartpoint.Helpers;

namespace Travelport.Smartpoint.Helpers.UI
{
    public class UIHelper
    {
        public static UIHelper Instance { get; } = new UIHelper();

        public TEControl CurrentTEControl { get; } = new TEControl();
        public List<SmartpointWindow> SmartpointWindows { get; } = new List<SmartpointWindow> { new SmartpointWindow() };

        public event EventHandler<TerminalConnectionChangedArgs> OnTerminalConnectionChanged;
        public event EventHandler<EventArgs> OnTerminalWindowActivated;

        public void RaiseTerminalConnectionChanged()
        {
            OnTerminalConnectionChanged?.Invoke(this, new TerminalConnectionChangedArgs());
        }

        public void RaiseTerminalWindowActivated()
        {
            OnTerminalWindowActivated?.Invoke(this, EventArgs.Empty);
        }

        public void ClearTextAfterActiveSOM(TEControl control)
        {
            Console.WriteLine("[host] entry line cleared");
        }

        public void AddMessageInTerminal(string message, TEControl control, bool option)
        {
            Console.WriteLine("[host] terminal: {0}", message);
        }

        /// <summary>
        /// A console has no focus to move.
        /// </summary>
        public void SetFocusToCurrentTEControl()
        {
        }

        public string GetTextFromTerminal(FlowDocument document)
        {
            return new TextRange(document.ContentStart, document.ContentEnd).Text;
        }
    }

    /// <summary>
    /// TerminalRTB is the terminal's WPF RichTextBox; none is made here, where there is no WPF.
    /// </summary>
    public class TEControl
    {
        public Connection Connection { get; } = new Connection();
        public object TerminalRTB { get; set; }
    }

    public class SmartpointWindow
    {
        public event CancelEventHandler Closing;

        public void RaiseClosing()
        {
            Closing?.Invoke(this, new CancelEventArgs());
        }
    }

    public class TerminalConnectionChangedArgs : EventArgs
    {
    }
}
