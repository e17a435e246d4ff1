// Stand-in for the FDT registration of MIDETRA.DTM.FDT.Runtime: a catalogue of the registered
// DTM classes with their communication protocol, which the frame reads.
using System;
using System.Collections.Generic;

namespace MIDETRA.DTM.FDT.Runtime
{
    public static class CRTRegisterServices
    {
        public enum RTCommProtocolId
        {
            RT_COMM_PROTOCOL_ID_HART
        }

        public static readonly Dictionary<Type, RTCommProtocolId> Registered = new Dictionary<Type, RTCommProtocolId>();

        public static void Register(Type t, RTCommProtocolId a_protocol)
        {
            Registered[t] = a_protocol;
        }

        public static void Unregister(Type t)
        {
            Registered.Remove(t);
        }
    }
}
