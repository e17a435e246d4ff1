// Stand-in for the HART device behind the DTM: its memory by communication item, filled from a
// data file (item TAB value a line). A write stores, a read gives back, and an item that the
// device does not hold is refused with a response code and its text.
using System;
using System.Collections.Generic;
using System.IO;
using MIDETRA.DTM.PrivateFunctions;

namespace MIDETRA.DTM.Device
{
    public class CHartDevice : ICommunication
    {
        private readonly Dictionary<string, string> m_memory = new Dictionary<string, string>();

        public CHartDevice(string a_dataFile)
        {
            foreach (string line in File.ReadAllLines(a_dataFile))
            {
                string[] fields = line.Split('\t');
                if (fields.Length == 2)
                {
                    m_memory[fields[0]] = fields[1];
                }
            }
        }

        public ICommunicationItemEventArgs Read(IFunctionArgument[] a_items)
        {
            return Transfer(a_items, item => item.Value = m_memory[item.CommunicationItem]);
        }

        public ICommunicationItemEventArgs Write(IFunctionArgument[] a_items)
        {
            return Transfer(a_items, item => m_memory[item.CommunicationItem] = item.Value);
        }

        /// <summary>
        /// Transfers the items in turn and stops at the first one that the device does not hold.
        /// </summary>
        private ICommunicationItemEventArgs Transfer(IFunctionArgument[] a_items, Action<IFunctionArgument> a_transfer)
        {
            foreach (IFunctionArgument item in a_items)
            {
                if (!Holds(item))
                {
                    return new CCommunicationItemEventArgs(item.CommunicationItem);
                }
                a_transfer(item);
            }
            return null;
        }

        private bool Holds(IFunctionArgument a_item)
        {
            return a_item.CommunicationItem != null && m_memory.ContainsKey(a_item.CommunicationItem);
        }
    }

    /// <summary>
    /// The device's answer to an item that it refuses: HART response code 2, invalid selection.
    /// </summary>
    public class CCommunicationItemEventArgs : ICommunicationItemEventArgs
    {
        public CCommunicationItemEventArgs(string a_item)
        {
            Item = a_item;
        }

        public int[] ResponseCode
        {
            get { return new[] { 2 }; }
        }

        public string ResponseCodeText
        {
            get { return "Invalid selection"; }
        }

        public int DeviceStatus
        {
            get { return 0; }
        }

        public int CommunicationStatus
        {
            get { return 0; }
        }

        public string Item { get; private set; }
    }
}
