using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Loader;

namespace TELMEDOR.Lib.Plugin
{
    /// <summary>
    /// Holder for .NET (5 and later): one collectible AssemblyLoadContext per assembly, the
    /// counterpart of AssemblyHolder's AppDomain per assembly. PluginManager takes the first type
    /// of this file as its holder, so this stays its only type.
    /// </summary>
    public class AssemblyHolder5 : AbstractAssemblyHolder
    {
        private readonly Dictionary<string, AssemblyLoadContext> contexts
            = new Dictionary<string, AssemblyLoadContext>();

        public override Assembly GetAssembly(string name)
            => contexts.TryGetValue(name.ToLower(), out var context) ? context.Assemblies.FirstOrDefault() : null;

        public override Assembly LoadAssembly(string path)
        {
            if (string.IsNullOrWhiteSpace(path))
                throw new ArgumentNullException(nameof(path));
            if (!File.Exists(path))
                throw new FileNotFoundException("Assembly file not found.", path);

            // The assembly already held for this path is returned instead of a second copy.
            var held = Find(path);
            if (held != null)
                return held;

            var name = Path.GetFileNameWithoutExtension(path).ToLower();
            var folder = Path.GetDirectoryName(Path.GetFullPath(path));
            var context = new AssemblyLoadContext(name, isCollectible: true);
            // Libraries the host shares with its plug-ins (Plugin, Scanner, ...) come from the
            // default context, so that "as PluginType" holds; the plug-in's own dependencies come
            // from its folder into its context.
            context.Resolving += (ctx, assemblyName) =>
            {
                if (AssemblyLoadContext.Default.Assemblies.Any(a => a.GetName().Name == assemblyName.Name))
                    return null;
                var dependency = Path.Combine(folder, assemblyName.Name + ".dll");
                return File.Exists(dependency) ? ctx.LoadFromAssemblyPath(dependency) : null;
            };
            var assembly = context.LoadFromAssemblyPath(Path.GetFullPath(path));
            contexts[name] = context;
            return assembly;
        }

        public override bool UnloadAssembly(Assembly assembly)
        {
            foreach (var entry in contexts)
            {
                if (entry.Value.Assemblies.Contains(assembly))
                {
                    contexts.Remove(entry.Key);
                    entry.Value.Unload();
                    return true;
                }
            }
            return false;
        }

        public override bool UnloadAssembly(string path)
        {
            var held = Find(path);
            return held != null && UnloadAssembly(held);
        }

        public override bool IsAssemblyLoaded(string path)
        {
            if (path is null)
                throw new ArgumentNullException(nameof(path));
            return Find(path) != null;
        }

        public override bool IsAssemblyLoaded(Assembly assembly)
            => contexts.Values.Any(c => c.Assemblies.Contains(assembly));

        private Assembly Find(string path)
            => contexts.Values.SelectMany(c => c.Assemblies)
                .FirstOrDefault(a => a.Location.ToLower() == Path.GetFullPath(path).ToLower());
    }
}
