using System;
using System.IO;

namespace TELMEDOR.Lib.Plugin
{
    /// <summary>
    /// Descriptive data for one plugin file; FileName and Name are derived from Location.
    /// </summary>
    public abstract class PluginInformation
    {
        /// <summary>
        /// The version of plugin itself. 
        /// </summary>
        public Version Version { get; }
        /// <summary>
        /// Types defined in plugin assembly.
        /// </summary>
        public Type[] Types { get; }
        /// <summary>
        /// Location of the file used for this plugin.
        /// </summary>
        public string Location { get; }
        /// <summary>
        /// Plugin file name.
        /// </summary>
        public string FileName { get; protected set; }
        /// <summary>
        /// Plugin name.
        /// </summary>
        public string Name { get; protected set; }
        /// <summary>
        /// true if plugin is available; missing dependency assemblies and such makes it
        /// unavailable.
        /// </summary>
        public bool Available { get; set; }
        /// <summary>
        /// Plugin error messages.
        /// </summary>
        public string ErrorMessage { get; set; }

        /// <summary>
        /// Needed for the new() constraint in PluginManager; leaves every property at its default.
        /// </summary>
        protected PluginInformation() { }

        protected PluginInformation(Version Version, Type[] Types, string Location, bool Available, string ErrorMessage)
        {
            this.Version = Version;
            this.Types = Types;
            this.Location = Location;
            // For Location "C:\app\Plugin.Foo.dll", FileName is "Plugin.Foo.dll" and Name is
            // "Plugin.Foo".
            this.FileName = Path.GetFileName(Location);
            this.Name = Path.GetFileNameWithoutExtension(Location);
            this.Available = Available;
            this.ErrorMessage = ErrorMessage;
        }
    }
}
