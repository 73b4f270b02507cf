// Stand-in for the DTM vendor framework: registration of a DTM's GUI types with the runtime.
// It keeps the registered types, as installation would leave them for the frame.
using System;
using System.Collections.Generic;

namespace IKS.DTM.FDT.Runtime
{
    public static class CRTRegisterServices
    {
        public enum RTCommProtocolId
        {
            ClientProtocol
        }

        private static readonly Dictionary<Type, RTCommProtocolId> s_registered = new Dictionary<Type, RTCommProtocolId>();

        public static void Register(Type t, RTCommProtocolId id)
        {
            lock (s_registered)
                s_registered[t] = id;
        }

        public static void Unregister(Type t)
        {
            lock (s_registered)
                s_registered.Remove(t);
        }

        /// <summary>The types registered for a protocol, in no particular order.</summary>
        public static Type[] GetRegisteredTypes(RTCommProtocolId id)
        {
            lock (s_registered)
            {
                var types = new List<Type>();
                foreach (var entry in s_registered)
                    if (entry.Value == id)
                        types.Add(entry.Key);
                return types.ToArray();
            }
        }
    }
}
