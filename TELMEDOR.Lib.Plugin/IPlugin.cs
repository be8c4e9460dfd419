using System;
using System.Reflection;

namespace TELMEDOR.Lib.Plugin
{
    /// <summary>
    /// Internal, so outside code relies on the Plugin base class rather than this contract.
    /// </summary>
    internal interface IPlugin
    {
        /// <summary>
        /// Gets the assembly which defines this Plugin's class and assembly information.
        /// </summary>
        Assembly Assembly { get; }

        /// <summary>
        /// Gets the version of this Plugin.
        /// </summary>
        Version Version { get; }
    }
}
