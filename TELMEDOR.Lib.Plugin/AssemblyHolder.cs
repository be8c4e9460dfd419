using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace TELMEDOR.Lib.Plugin
{
    /// <summary>
    /// Base for the holder that keeps plugin assemblies apart; the runtime-specific implementation
    /// is picked by PluginManager.
    /// </summary>
    public abstract class AbstractAssemblyHolder
    {
        /// <summary>
        /// Gets the first assembly held by the domain of the given name.
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public abstract Assembly GetAssembly(string name);

        /// <summary>
        /// This loads assembly after kina checking that it is already loaded or not.
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public abstract Assembly LoadAssembly(string path);

        /// <summary>
        /// This unloads assembly, but it is not safe to unload because unloading assemblies
        /// should be done by unloading appDomain, which is part where there are error prone.
        /// <strong color="red">This lacks verification, to make sure that the unloading appDomain
        /// does not create memory leak.</strong>
        /// </summary>
        /// <param name="assembly"></param>
        /// <returns></returns>
        public abstract bool UnloadAssembly(Assembly assembly);

        /// <summary>
        /// Same reason as above.
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public abstract bool UnloadAssembly(string path);

        public abstract bool IsAssemblyLoaded(string path);
        public abstract bool IsAssemblyLoaded(Assembly assembly);
    }

    /// <summary>
    /// Holder that uses one AppDomain per assembly, the route taken on .NET Framework.
    /// </summary>
    public class AssemblyHolder : AbstractAssemblyHolder
    {
        protected byte[] LoadAssemblyBytes(string path)
        {
            if (!File.Exists(path))
            {
                throw new FileNotFoundException();
            }

            return File.ReadAllBytes(path);
        }

        private Dictionary<string, AppDomain> appDomains
            = new Dictionary<string, AppDomain>();

        // Assemblies loaded from bytes report no file location of their own, so the path each one
        // was loaded from is kept here for the path searches.
        private readonly Dictionary<Assembly, string> loadedPaths = new Dictionary<Assembly, string>();

        private string LocationOf(Assembly assembly)
            => loadedPaths.TryGetValue(assembly, out var path) ? path : assembly.Location;

        private AppDomain GetDomain(string domain)
        {
            if (domain is null)
                throw new ArgumentNullException(nameof(domain));

            // Keys are lowercased so "Foo" and "foo" map to the same domain; every lookup must go
            // through this method to keep that rule.
            domain = domain.ToLower();

            if(!appDomains.ContainsKey(domain))
            {
                // One AppDomain per assembly name, so unloading one domain drops only the
                // assemblies loaded into it.
                var d = AppDomain.CreateDomain(domain);
                appDomains.Add(domain, d);
            }

            return appDomains[domain];
        }

        public override Assembly GetAssembly(string name)
        {
            var appdomain = GetDomain(name);
            // Index 0 assumes the domain already holds at least one assembly; a freshly created
            // domain for an unknown name is returned here too, since GetDomain creates it on
            // demand.
            return appdomain.GetAssemblies()[0];
        }

        public override Assembly LoadAssembly(string path)
        {
            #region Input checks
            if (string.IsNullOrWhiteSpace(path))
                throw new ArgumentNullException(nameof(path));

            if (!File.Exists(path))
                throw new FileNotFoundException("Assembly file not found.", path);

            var assemblyName = Path.GetFileNameWithoutExtension(path);
            if (string.IsNullOrWhiteSpace(assemblyName))
                throw new ArgumentException("Invalid file name.", nameof(path));

            assemblyName = assemblyName.ToLower();
            #endregion

            Assembly foundAssembly = null;
            // Locations are compared lowercased, so "C:\P\A.dll" and "c:\p\a.dll" count as the
            // same file.
            path = path.ToLower();

            #region search for loaded assemblies within appdomains
            // If the same file is already loaded in any held domain, the existing assembly is
            // returned instead of loading a second copy.
            foreach (var appdomain in appDomains.Values) 
            { 

                foreach(var assembly in appdomain.GetAssemblies())
                {
                    if (LocationOf(assembly).ToLower().Equals(path))
                    {
                        foundAssembly = assembly;
                    }
                }
            }

            if (foundAssembly != null)
            {
                return foundAssembly;
            }
            #endregion

            var domain = GetDomain(assemblyName);
            // Loads from bytes, so no file handle stays open on the path; the path is kept for the
            // searches, since the loaded assembly may report an empty or another Location.
            var loaded = domain.Load(LoadAssemblyBytes(path));
            loadedPaths[loaded] = path;
            return loaded;
        }

        public override bool UnloadAssembly(Assembly assembly)
        {
            foreach (var kvp in appDomains)
            {
                string name = kvp.Key;
                var ad = kvp.Value;

                var assemblies = ad.GetAssemblies();
                foreach (var a in assemblies)
                {
                    if (a == assembly)
                    {
                        // Unloading the domain removes every assembly in it, and the entry is
                        // dropped from the map so a later load creates a fresh domain.
                        AppDomain.Unload(ad);
                        // Returning right after Remove keeps the dictionary from being changed
                        // while its enumeration continues.
                        appDomains.Remove(name);
                        return true;
                    }
                }
            }

            return false;
        }

        public override bool UnloadAssembly(string path)
        {
            // LoadAssembly is used here only as a lookup; because IsAssemblyLoaded passed, it
            // returns the already-held assembly rather than loading again.
            return (IsAssemblyLoaded(path))? UnloadAssembly(LoadAssembly(path)) : false;
        }

        public override bool IsAssemblyLoaded(string path)
        {
            if (path is null)
                throw new ArgumentNullException(nameof(path));

            foreach (var kvp in appDomains)
            {
                var ad = kvp.Value;

                var assemblies = ad.GetAssemblies();
                foreach (var a in assemblies)
                {
                    if (LocationOf(a).ToLower() == path.ToLower())
                    {
                        return true;
                    }
                }
            }

            return false;
        }

        public override bool IsAssemblyLoaded(Assembly assembly)
        {
            foreach (var kvp in appDomains)
            {
                var ad = kvp.Value;

                var assemblies = ad.GetAssemblies();
                foreach (var a in assemblies)
                {
                    if (assembly == a)
                    {
                        return true;
                    }
                }
            }

            return false;
        }
    }
}
