/*
 * Defines the base class for scanner plug-ins and the manager that checks and describes plug-in
 * assemblies. A concrete scanner derives from Scanner, implements connecting, enabling and
 * replies, and reports each scan through RaiseOnScanEvent. Handlers of that event receive
 * OnScanEventArgs holding a ScanResult and may set ReturnData, which the raising scanner then
 * reads back. ScannerManager reads assemblies through the inherited assemblyHolder. VerifyAssembly
 * accepts an assembly with a type directly derived from Scanner, and GetPluginInformation builds
 * ScannerInformation from the assembly's main type and its static IsAvailable method.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using TELMEDOR.Lib.Plugin;

namespace TELMEDOR.Lib.Scanner
{
    /// <summary>
    /// Connected and Enabled have protected setters, so only the derived scanner updates them.
    /// </summary>
    public abstract class Scanner : Plugin.Plugin, IScanner
    {
        // Get DLLs from user32.dll file
        [DllImport("user32.dll", CharSet = CharSet.Unicode)]
        protected static extern int MessageBox(IntPtr hWnd, string text, string caption, uint type);

        [DllImport("user32.dll", CharSet = CharSet.Unicode)]
        protected static extern void CreateDialogIndirectParamA(IntPtr hWnd, string text);

        [DllImport("user32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        protected static extern IntPtr CreateWindowEx(
            UInt32 dwExStyle,
            UInt16 regClassResult,
            string lpWindowName,
            UInt32 dwStyle,
            Int32 x,
            Int32 y,
            Int32 nWidth,
            Int32 nHeight,
            IntPtr hWndParent,
            IntPtr hMenu,
            IntPtr hInstance,
            IntPtr pvParam);

        [DllImport("user32.dll")]
        protected static extern bool ShowWindow(
            IntPtr hWnd,
            Int32 nCmdShow);

        [DllImport("kernel32.dll")]
        protected static extern UInt32 GetLastError();
        // End of DLLs

        // Define a delegate for Scan Event
        public delegate void OnScanEventHandler(object sender, OnScanEventArgs e);
        // Define an event to be raised when a scan occoured
        public event OnScanEventHandler OnScanEvent;
        // Raise event
        protected virtual OnScanEventArgs RaiseOnScanEvent(OnScanEventArgs e)
        {
            // With no subscribers nothing is invoked, but e is still returned unchanged.
            OnScanEvent?.Invoke(this, e);
            // Returning the same instance lets the caller read any ReturnData a handler assigned.
            return e;
        }
        // End of Event

        [JsonProperty]
        public virtual bool IsActive { get; set; }
        /// <summary>
        /// Members marked JsonProperty are serialized with the scanner's settings; Connected and
        /// Enabled are JsonIgnore, so they are not saved or restored.
        /// </summary>
        [JsonProperty]
        public virtual bool HostAck { get; set; } = false;
        [JsonProperty]
        public virtual bool PromptOnError { get; set; } = false;
        [JsonProperty]
        public string Name { get; set; }
        [JsonIgnore]
        public virtual bool Connected { get; protected set; } = false;
        [JsonIgnore]
        public virtual bool Enabled { get; protected set; } = false;

        public abstract List<Scanner> DiscoverScanners();
        public abstract Task<List<Scanner>> DiscoverScannersAsync();
        public abstract bool Connect();
        public abstract bool Disconnect();
        public abstract void Dispose();
        public abstract void Enable();
        public abstract void Disable();
        public abstract bool SendAccepted();
        public abstract bool SendRejected();
        public abstract bool SendCustom(object data);
        public abstract ScannerInformation GetScannerInformation();
    }

    public class ScannerInformation : PluginInformation
    {
        public Type ScannerType { get; private set; }

        public ScannerInformation() : base() { }

        public ScannerInformation(
            Version Version,
            Type[] Types,
            Type ScannerType,
            string Location,
            bool Available,
            string ErrorMessage)
            : base(Version, Types, Location, Available, ErrorMessage)
        {
            this.ScannerType = ScannerType;
            // Drops the first eight characters of the Name set by the base constructor; a Name
            // shorter than eight characters throws ArgumentOutOfRangeException.
            Name = Name.Substring(8);
        }

        public override string ToString()
        {
            var available = Available ? "Available" : "Not Available";
            return $"{Name} [{Version}] [{available}]";
        }
    }

    public class ScannerManager : PluginManager<Scanner, ScannerInformation>
    {
        public override List<string> GetAvailablePluginPaths()
        {
            return SearchForPlugins();
        }

        public override List<ScannerInformation> GetLoadedPlugins()
        {
            return LoadedPlugins;
        }

        public override ScannerInformation GetPluginInformation(string filename)
        {
            // Path.Combine returns filename unchanged when it is already an absolute path, so
            // AppRoot applies only to relative names.
            var path = System.IO.Path.Combine(AppRoot, filename);
            return GetPluginInformationFromPath(path);
        }

        public override ScannerInformation GetPluginInformationFromPath(string path)
        {
            // An assembly not held yet is loaded only long enough to read its information and is
            // unloaded before returning, so the returned Types and ScannerType then refer to an
            // unloaded assembly; a plug-in loaded with LoadPlugin stays held.
            var held = assemblyHolder.IsAssemblyLoaded(path);
            var assembly = assemblyHolder.LoadAssembly(path);
            try {
                return this.GetPluginInformation(assembly);
            } finally {
                // Also when reading the information throws.
                if (!held)
                    assemblyHolder.UnloadAssembly(assembly);
            }
        }

        public override ScannerInformation GetPluginInformation(Assembly assembly)
        {
            // GetTypes throws ReflectionTypeLoadException if any type in the assembly cannot be
            // loaded.
            Type[] Types = assembly.GetTypes();

            // Get main class
            var mainName = assembly.GetName().Name.Split('.').Last();
            // The main type is matched by simple name against the last dot-separated part of the
            // assembly name; for example, assembly "A.B.Foo" needs a type named "Foo". First
            // throws InvalidOperationException when no type matches.
            Type main = Types.First(t => t.Name == mainName);

            // Get static method IsAvailable
            var method = main.GetMethod("IsAvailable");
            var (Available, ErrorMessage) = ((bool, string))method.Invoke(null, null);
            // An unavailable plug-in still yields information with Available false; its message
            // goes only to debug output.
            if (!Available)
                System.Diagnostics.Debug.WriteLine(ErrorMessage);

            return new ScannerInformation(
                assembly.GetName().Version,
                Types,
                main,
                assembly.Location,
                Available,
                ErrorMessage);
        }

        protected override bool VerifyAssembly(Assembly assembly)
        {
            // Only each type's direct base type is compared, so a type deriving from Scanner
            // through an intermediate class does not count. Types without a base type contribute
            // null, which never matches.
            var baseTypes = assembly.GetTypes()
                .Select(type => type.BaseType)
                .ToList();

            if (baseTypes.Contains(typeof(Scanner)))
                return true;
            return false;
        }

        public override List<string> GetAvailablePluginNames()
        {
            List<string> pluginNames = base.GetAvailablePluginNames();
            // Applies the same eight-character trim as the ScannerInformation constructor, so
            // these names line up with ScannerInformation.Name; a name shorter than eight
            // characters throws.
            return pluginNames.ConvertAll(p => p.Substring(8));
        }
    }

    public class OnScanEventArgs
    {
        public ScanResult ScanData { get; set; }
        /// <summary>
        /// ReturnData has a public setter, so an event handler can set the reply the scanner reads
        /// back after raising the event.
        /// </summary>
        public object ReturnData { get; set; }

        public OnScanEventArgs(ScanResult ScanData, object ReturnData)
        {
            this.ScanData = ScanData;
            this.ReturnData = ReturnData;
        }
    }

    /// <summary>
    /// Contain information about what was scanned
    /// </summary>
    public class ScanResult
    {
        /// <summary>
        /// The scanned data
        /// </summary>
        [JsonProperty]
        public string ScanData { get; set; }
        /// <summary>
        /// The type of the scan, e.g. QRCODE,UPC, etc.
        /// </summary>
        [JsonProperty]
        public ScanType ScanType { get; set; } = ScanType.UNKNOWN;
        /// <summary>
        /// The time when the scan happened
        /// </summary>
        [JsonProperty]
        public DateTime Timestamp { get; set; }

        /// <summary>
        /// String representation of this object
        /// </summary>
        /// <returns>Formatted string, looks like this: 2021-09-27T12:56:57.3341632+02:00:QRCODE:1234-5678</returns>
        public override string ToString()
        {
            // Timestamp is formatted with DateTime's default ToString, which follows the current
            // culture.
            return $"{Timestamp}:{ScanType}:{ScanData}";
        }
    }

    /// <summary>
    /// Supported scan types
    /// </summary>
    public enum ScanType
    {
        /// <summary>
        /// UNKNOWN is the enum's zero value, so it is also what a default or unset ScanType holds.
        /// </summary>
        UNKNOWN = 0,
        CODE39 = 1,
        CCODE128 = 2,
        INTERLEAVED2OF5 = 3,
        UPC = 4, // Universal Product Code (UPC)
        EAN13 = 5,
        PDF417 = 6,
        DATAMATRIX = 7,
        QRCODE = 8,
        KEYBOARD = 9,
        DataMan470 = 10
    }
}
