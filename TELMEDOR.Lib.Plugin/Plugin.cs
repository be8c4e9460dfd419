using Newtonsoft.Json;
using System;
using System.Reflection;
namespace TELMEDOR.Lib.Plugin
{
    /// <summary>
    /// Minimum requirements for a plugin. You
    /// shoud inherit this class to create your 
    /// own sample plugin
    /// </summary>
    public abstract class Plugin : IPlugin
    {
        /// <summary>
        /// Gets the assembly which defines this Plugin's class and assembly information.
        /// </summary>
        [JsonIgnore]
        public Assembly Assembly { get; }

        /// <summary>
        /// Gets the version of this Plugin.
        /// </summary>
        [JsonIgnore]
        public Version Version { get; }

        /// <summary>
        /// Assembly and Version describe the assembly that defines the concrete subclass, not this
        /// library.
        /// </summary>
        public Plugin()
        {
            Assembly = Assembly.GetAssembly(GetType());
            Version = Assembly.GetName().Version;
        }
    }
}
