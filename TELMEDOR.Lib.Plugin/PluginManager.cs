/*
 * Manages plugin assemblies through one assembly holder, shared by every manager of the same
 * closed generic type and chosen when that type is first used. Derived classes supply the plugin
 * paths, the loaded list and the information readers. The base keeps a cache of available plugin
 * information, refreshed at construction and on every GetPluginByName call, and a list of loaded
 * plugins matched by location. The dialog helpers load a separate WinUI assembly named from the
 * plugin type and the target type, invoke its ShowDialog, then unload it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

using System.Runtime.InteropServices;

namespace TELMEDOR.Lib.Plugin
{
    public abstract class PluginManager<PluginType, PluginInformationType> : IPluginManager<PluginType, PluginInformationType>
        where PluginType : Plugin
        where PluginInformationType : PluginInformation, new()
    {
        protected static readonly string AppRoot = Path.GetDirectoryName(Assembly.GetEntryAssembly().Location);
        /// <summary>
        /// Static fields initialise in textual order, so AppRoot is already set when
        /// InitializeAssemblyHolder combines it into the holder path.
        /// </summary>
        protected static AbstractAssemblyHolder assemblyHolder = InitializeAssemblyHolder();

        private static AbstractAssemblyHolder InitializeAssemblyHolder()
        {
            // if we are using NET Framework
            if (!IsNet5())
            {
                return new AssemblyHolder();
            }
            // assume NET
            else
            {
                // The holder assembly must sit beside the entry assembly.
                var path = Path.Combine(AppRoot, "Plugin.Holder5.dll");
                var asm = Assembly.LoadFrom(path);
                var types = asm.GetTypes();
                // The first type GetTypes returns is taken as the holder; if it is not an
                // AbstractAssemblyHolder, the as-cast leaves the field null.
                return Activator.CreateInstance(types[0]) as AbstractAssemblyHolder;
            }
        }

        /// <summary>
        /// Any description without ".NET Framework" counts as the newer runtime, so .NET Core and
        /// .NET descriptions both return true.
        /// </summary>
        protected static bool IsNet5()
        {
            var desc = RuntimeInformation.FrameworkDescription;

            if (desc.Contains(".NET Framework"))
                return false;
            else
                return true;
        }

        /// <summary>
        /// Grows in LoadPluginFromPath and shrinks in the UnloadPlugin overloads; each entry is
        /// matched by its Location.
        /// </summary>
        protected List<PluginInformationType> LoadedPlugins { get; } = new List<PluginInformationType>();
        /// <summary>
        /// Replaced as a whole by each GetAvailablePlugins call.
        /// </summary>
        protected List<PluginInformationType> AvailablePlugins { get; } = new List<PluginInformationType>();

        protected Type pluginType;
        protected string pluginTypeNamespace;
        protected string pluginTypeName;

        public PluginManager()
        {
            pluginType = typeof(PluginType);
            pluginTypeNamespace = pluginType.Namespace;
            pluginTypeName = pluginType.Name;

            // This virtual call runs overrides before the derived constructor body, so
            // GetAvailablePluginPaths and GetPluginInformation(string) must not rely on fields
            // that constructor sets; the base GetPluginInformation(string) throws, so derived
            // classes have to override it.
            GetAvailablePlugins();
        }

        public int Count { get => LoadedPlugins.Count; }

        /// <summary>
        /// Searches application root for plugins interested in.
        /// </summary>
        protected List<string> SearchForPlugins()
            => SearchForPlugins(AppRoot);
        protected List<string> SearchForPlugins(string path)
        {
            // With pluginTypeName "MyPlugin", the pattern "MyPlugin.*.dll" matches
            // "MyPlugin.Foo.dll" and also the dialog file "MyPlugin.Foo.WinUI.dll", which the next
            // filter drops.
            var candidateFileNames = Directory.GetFiles(path, pluginTypeName + ".*.dll");

            // Exclude unused fils
            candidateFileNames = candidateFileNames.Where(filename => !filename.Contains("WinUI")).ToArray();

            if (candidateFileNames.Length == 0)
                return new List<string>();

            return candidateFileNames.ToList();
        }

        /// <summary>
        /// Returns filenames of matching plugins.
        /// </summary>
        /// <returns></returns>
        public virtual List<string> GetAvailablePluginNames()
        {
            var paths = GetAvailablePluginPaths();

            // Removes nulls in place from the list the override returned.
            int nullRemoved = paths.RemoveAll(p => p is null);
            if(nullRemoved > 0)
            {
                System.Diagnostics.Debug.WriteLine(string.Format(
                    "GetAvailablePluginPaths returned {0} null items.", nullRemoved));
            }

            // For example "plugins/MyPlugin.Foo.dll" becomes "MyPlugin.Foo".
            return paths.ConvertAll(p =>System.IO.Path.GetFileNameWithoutExtension(p));
        }

        /// <summary>
        /// Gets information from plugin paths.
        /// </summary>
        /// <returns></returns>
        public virtual List<PluginInformationType> GetAvailablePlugins()
        {
            var paths = GetAvailablePluginPaths();

            // Information is collected into a separate list first, so if GetPluginInformation
            // throws partway, the cache keeps its previous contents.
            List<PluginInformationType> result = new List<PluginInformationType>();

            foreach (var path in paths)
            {
                result.Add(GetPluginInformation(path));
            }

            AvailablePlugins.Clear();
            AvailablePlugins.AddRange(result);

            return result;
        }

        /// <summary>
        /// Loads plugin from application root.
        /// </summary>
        /// <param name="filename"></param>
        /// <returns></returns>
        public Assembly LoadPlugin(string filename)
        {
            // A rooted filename makes Path.Combine return it unchanged, so full paths work here
            // too.
            var path = Path.Combine(AppRoot, filename);
            return LoadPluginFromPath(path);
        }

        public Assembly LoadPluginFromPath(string path)
        {
            // AssemblyHolder returns the assembly already loaded from the same path rather than
            // loading it again, so repeated loads give the same instance there.
            var assembly = assemblyHolder.LoadAssembly(path);
            // A plug-in that passes VerifyAssembly is recorded once with its information.
            if (assembly != null && VerifyAssembly(assembly) && !LoadedPlugins.Any(p => p.Location == assembly.Location))
                LoadedPlugins.Add(GetPluginInformation(assembly));
            return assembly;
        }

        /// <summary>
        /// Accepts every assembly; overrides decide which loaded assemblies are recorded in
        /// LoadedPlugins.
        /// </summary>
        protected virtual bool VerifyAssembly(Assembly assembly)
        {
            return true;
        }

        /// <summary>
        /// Reload all plugins
        /// </summary>
        /// <returns></returns>
        public bool ReloadPlugins()
        {
            // Every available path is still loaded after a failed unload or load; the result is
            // true only if all of them succeed.
            bool result = UnloadAllPlugins();
            foreach (var path in GetAvailablePluginPaths())
                result &= LoadPluginFromPath(path) != null;
            return result;
        }

        /// <summary>
        /// Unloads all plugins.
        /// </summary>
        /// <returns></returns>
        public bool UnloadAllPlugins()
        {
            bool result = true;
            // The copy is needed because UnloadPlugin removes entries from LoadedPlugins, and
            // changing a list during foreach throws.
            foreach (var plugin in LoadedPlugins.ToList())
                result &= UnloadPlugin(plugin.Location);
            return result;
        }

        public bool UnloadPlugin(Assembly assembly)
        {
            // The entry is removed before the holder runs, so it leaves the list even when the
            // unload returns false.
            LoadedPlugins.RemoveAll(p => p.Location == assembly.Location);
            return assemblyHolder.UnloadAssembly(assembly);
        }

        public bool UnloadPlugin(string filename)
        {
            var path = Path.Combine(AppRoot, filename);
            // Case-insensitive, matching the lowercase path comparison the holder uses.
            LoadedPlugins.RemoveAll(p => p.Location.ToLower() == path.ToLower());
            return assemblyHolder.UnloadAssembly(path);
        }

        /// <summary>
        /// Throws until overridden; LoadPluginFromPath calls this for each assembly it records.
        /// </summary>
        public virtual PluginInformationType GetPluginInformation(Assembly assembly)
        {
            throw new NotImplementedException();
        }

        public virtual PluginInformationType GetPluginInformation(string filename)
        {
            throw new NotImplementedException();
        }

        public virtual PluginInformationType GetPluginInformationFromPath(string path)
        {
            throw new NotImplementedException();
        }

        public abstract List<string> GetAvailablePluginPaths();

        public abstract List<PluginInformationType> GetLoadedPlugins();

        /// <summary>
        /// A null obj throws here, since GetType is called on it.
        /// </summary>
        public virtual bool ProvidesWinFormsFor(object obj) => ProvidesWinFormsFor(obj.GetType());

        public virtual bool ProvidesWinFormsFor(Type type)
        {
            // check for only DLL that has Plugin.WinUI prefix
            var name = pluginTypeName + "." + type.Name + ".WinUI.dll";

            // With pluginTypeName "MyPlugin" and type Foo, this looks for "MyPlugin.Foo.WinUI.dll"
            // in the application root.
            var exists = File.Exists(Path.Combine(AppRoot, name));
            if (!exists)
            {
                return false;
            }

            // The dialog assembly stays loaded after this check.
            var assembly = LoadPlugin(name);
            if (assembly == null)
            {
                return false;
            }
            var types = assembly.GetTypes();
            // Substring match, so the first type whose name contains type.Name counts.
            var matchingType = types.FirstOrDefault(t => t.Name.Contains(type.Name));

            return matchingType != null;
        }

        public virtual object DisplayWinFormsFor(object obj)
        {
            string type;
            Type t = obj.GetType();
            bool isString = t == typeof(string);
            // A string argument names the plugin type to create, not an object to edit.
            if (isString)
            {
                type = obj.ToString();
            }
            else
            {
                type = t.Name;
            }

            // check for only DLL that has Plugin.WinUI prefix
            var name = pluginTypeName + "." + type + ".WinUI.dll";
            if (IsNet5())
            {
                // On the newer runtime the dialog assembly carries the WinUI5 suffix instead.
                name = pluginTypeName + "." + type + ".WinUI5.dll";
            }

            var assembly = LoadPlugin(name);
            if (assembly == null)
            {
                return null;
            }

            object result = null;

            var types = assembly.GetTypes();
            // For those who added "Plugin." prefix to dialogs without explicitly using it.
            if (isString)
            {
                // Substring match on the given name; the first matching type is used.
                var matchingType = types.FirstOrDefault(t => t.Name.Contains(obj.ToString()));
                // Null when no available plugin has a type of that name; no dialog then matches.
                var namedPluginType = GetPluginByName(obj.ToString())?.GetType();
                #region registration dialog
                if (matchingType != null)
                {
                    // uses Activator to call parameterless constructor.
                    var instance = Activator.CreateInstance(matchingType);
                    var methods = matchingType.GetMethods();
                    foreach (var method in methods)
                    {
                        var parameterInfos = method.GetParameters();
                        if (method.Name == "ShowDialog" && parameterInfos.Length == 1 &&
                            parameterInfos[0].ParameterType.FullName == namedPluginType?.FullName)
                        {
                            // One null argument, so the dialog starts with no existing plugin and
                            // creates one.
                            result = method.Invoke(instance, new object[1]);
                            break;
                        }
                    }
                }
                #endregion
            }
            else
            {
                // note: this dialog returns Plugin object.
                var matchingType = types.FirstOrDefault(t => t.Name.Contains(type));
                #region registration dialog
                if (matchingType != null)
                {
                    // uses Activator to call parameterless constructor.
                    var instance = Activator.CreateInstance(matchingType);
                    var methods = matchingType.GetMethods();
                    foreach (var method in methods)
                    {
                        var parameterInfos = method.GetParameters();
                        if (method.Name == "ShowDialog" && parameterInfos.Length == 1 &&
                            parameterInfos[0].ParameterType.FullName == t.FullName)
                        {
                            // Passes obj itself so the dialog edits that object.
                            result = method.Invoke(instance, new object[] { obj });
                            break;
                        }
                    }
                }
                #endregion
            }

            // UnloadPlugin combines the same root and name as LoadPlugin did, so the same dialog
            // assembly is unloaded after the dialog returns.
            UnloadPlugin(name);
            return result;
        }

        public PluginType GetPluginByName(string name)
        {
            // Rereads every plugin's information on each call.
            GetAvailablePlugins();
            foreach (var plugin in AvailablePlugins) // plugins currently loaded, added by GetAvailablePlugins
            {
                // plugin.Types are types for json classes
                var type = plugin.Types.FirstOrDefault(t => t.Name.ToLower() == name.ToLower());
                // Case-insensitive; the first plugin in path order with a matching type wins.
                if (type != null)
                {
                    // Needs a public parameterless constructor; the as-cast yields null if the
                    // type does not derive from PluginType.
                    return Activator.CreateInstance(type) as PluginType;
                }
            }

            // Null, since PluginType is a class.
            return default(PluginType);
        }
    }
}
