// Part of a stand-in for the Office interop assemblies, written from this project's callers.
// The add-in life-cycle contract that a host calls on a loaded add-in.

using System;

namespace Extensibility
{
    /// <summary>
    /// How the add-in was loaded. The add-in only receives the value, so no member is named here.
    /// </summary>
    public enum ext_ConnectMode
    {
    }

    /// <summary>
    /// Why the add-in is being unloaded. The add-in only receives the value, so no member is named
    /// here.
    /// </summary>
    public enum ext_DisconnectMode
    {
    }

    /// <summary>Called by the host as it loads, runs and unloads the add-in.</summary>
    public interface IDTExtensibility2
    {
        /// <summary>
        /// The add-in was loaded. <paramref name="Application"/> is the host application and
        /// <paramref name="AddInInst"/> the host's record of the add-in.
        /// </summary>
        void OnConnection(object Application, ext_ConnectMode ConnectMode, object AddInInst, ref Array custom);

        /// <summary>The add-in is being unloaded.</summary>
        void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom);

        /// <summary>The host's set of loaded add-ins changed.</summary>
        void OnAddInsUpdate(ref Array custom);

        /// <summary>The host finished starting.</summary>
        void OnStartupComplete(ref Array custom);

        /// <summary>The host is about to shut down.</summary>
        void OnBeginShutdown(ref Array custom);
    }
}
