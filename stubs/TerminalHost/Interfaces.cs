// Stand-in for the terminal host's shared interfaces (Travelport.Smartpoint.CommonLibrary.Interfaces):
// the entry about to be sent, which a handler may change or mark handled so the host does not send it.
using System;

namespace Travelport.Smartpoint.CommonLibrary.Interfaces
{
    public class TerminalEventArgs : EventArgs
    {
        public TerminalEventArgs(string terminalEntry)
        {
            TerminalEntry = terminalEntry;
        }

        public string TerminalEntry { get; set; }
        public bool Handled { get; set; }
    }
}
