/*
 * Checks ScannerManager's plug-in handling against the real plug-in DLL in the test output folder.
 * Covered are listing, information by file name, path or assembly, creation by name, loading,
 * unloading and reloading, and the WinForms dialog lookup. Each test uses a new manager.
 * InOtherDirectory switches the working directory to the temp folder, which shows that a bare file
 * name is looked up in the host folder. The dialog test copies the plug-in under dialog file names
 * and always unloads and deletes those copies afterwards. A last test checks the ordering rule of
 * the holder assembly.
 */
using System.IO;
using System.Linq;
using TELMEDOR.Lib.Plugin;
using TELMEDOR.Lib.Scanner;
using TELMEDOR.Lib.Scanner.KeyenceScanner;
using Xunit;

namespace LibraryTests
{
    /// <summary>
    /// The plug-in is the real Scanner.KeyenceScanner.dll beside these tests.
    /// </summary>
    public class PluginManagerTests
    {
        /// <summary>
        /// Built from the test assembly's own location, so it points into the output folder
        /// wherever the tests run from.
        /// </summary>
        private static readonly string PluginPath = Path.Combine(Path.GetDirectoryName(typeof(PluginManagerTests).Assembly.Location), "Scanner.KeyenceScanner.dll");

        [Fact]
        public void AvailablePluginsListKeyenceScanner()
        {
            var manager = new ScannerManager();
            var info = Assert.Single(manager.GetAvailablePlugins());
            // ToString gives the name, the version in brackets and the availability in brackets.
            Assert.Equal("KeyenceScanner [1.0.0.0] [Available]", info.ToString());
            // Compared by FullName for the same reason as in PluginByNameCreatesTheScanner.
            Assert.Equal(typeof(KeyenceScanner).FullName, info.ScannerType.FullName);
            Assert.Equal(new[] { "KeyenceScanner" }, manager.GetAvailablePluginNames());
        }

        [Fact]
        public void PluginInformationFromFileNamePathAndAssembly()
        {
            var manager = new ScannerManager();
            // A bare file name is enough; the manager resolves it in the host folder.
            Assert.Equal("KeyenceScanner", manager.GetPluginInformation("Scanner.KeyenceScanner.dll").Name);
            Assert.Equal(PluginPath, manager.GetPluginInformationFromPath(PluginPath).Location);
            var info = manager.GetPluginInformation(typeof(KeyenceScanner).Assembly);
            Assert.True(info.Available);
            Assert.Equal("Scanner.KeyenceScanner.dll", info.FileName);

            // An assembly without a type of its name throws, and is not held afterwards.
            var other = Path.Combine(Path.GetDirectoryName(PluginPath), "KeyenceReader.dll");
            Assert.ThrowsAny<System.Exception>(() => manager.GetPluginInformationFromPath(other));
            // False here means the failed load left nothing held for that path.
            Assert.False(manager.UnloadPlugin(other));
        }

        [Fact]
        public void PluginByNameCreatesTheScanner()
        {
            var manager = new ScannerManager();
            // The plug-in lives in its own load context and shares the Scanner base with the host.
            Scanner scanner = manager.GetPluginByName("keyencescanner");
            // The plug-in's type is loaded in its own context, so it is not the same Type object
            // as typeof(KeyenceScanner); only the names can match.
            Assert.Equal(typeof(KeyenceScanner).FullName, scanner.GetType().FullName);
            // An unknown plug-in name gives null rather than an exception.
            Assert.Null(manager.GetPluginByName("CognexScanner"));
        }

        [Fact]
        public void LoadUnloadAndReload()
        {
            var manager = new ScannerManager();
            var assembly = manager.LoadPlugin("Scanner.KeyenceScanner.dll");
            // Loading by file name and then by full path returns the same held assembly, not a
            // second copy.
            Assert.Same(assembly, manager.LoadPluginFromPath(PluginPath));
            // Looking at the available plug-ins leaves the loaded one held.
            manager.GetAvailablePlugins();
            Assert.Equal("KeyenceScanner", Assert.Single(manager.GetLoadedPlugins()).Name);
            Assert.Equal(1, manager.Count);
            Assert.True(manager.UnloadPlugin(assembly));
            Assert.Equal(0, manager.Count);

            // A file name is the host folder's, whatever the working directory.
            InOtherDirectory(() =>
            {
                manager.LoadPlugin("Scanner.KeyenceScanner.dll");
                Assert.True(manager.UnloadPlugin("Scanner.KeyenceScanner.dll"));
                Assert.Equal(0, manager.Count);
            });

            // Reloading finds the one plug-in file again, so the count returns to 1.
            Assert.True(manager.ReloadPlugins());
            Assert.Equal(1, manager.Count);
            Assert.True(manager.UnloadAllPlugins());
            Assert.Empty(manager.GetLoadedPlugins());
        }

        [Fact]
        public void WinFormsDialogIsLookedForBesideTheHost()
        {
            var manager = new ScannerManager();
            // Before any dialog file exists the manager reports no WinForms dialog.
            Assert.False(manager.ProvidesWinFormsFor(new KeyenceScanner()));
            var dialog = Path.Combine(Path.GetDirectoryName(PluginPath), "Scanner.KeyenceScanner.WinUI.dll");
            var other = Path.Combine(Path.GetDirectoryName(PluginPath), "Scanner.Other.WinUI5.dll");
            // The copy only supplies a file with the expected dialog name; its content is the
            // plug-in itself.
            File.Copy(PluginPath, dialog, true);
            try
            {
                InOtherDirectory(() => Assert.True(manager.ProvidesWinFormsFor(new KeyenceScanner())));
                // A dialog file for a type name that no plug-in has shows nothing.
                File.Copy(PluginPath, other, true);
                Assert.Null(manager.DisplayWinFormsFor("Other"));
            }
            finally
            {
                // Unloads anything the dialog checks loaded before both copies are deleted, so
                // later tests find no dialog file.
                manager.UnloadPlugin("Scanner.KeyenceScanner.WinUI.dll");
                File.Delete(dialog);
                File.Delete(other);
            }
        }

        /// <summary>
        /// Restores the working directory even when the action throws, so other tests see the usual
        /// one.
        /// </summary>
        private static void InOtherDirectory(System.Action action)
        {
            var current = Directory.GetCurrentDirectory();
            Directory.SetCurrentDirectory(Path.GetTempPath());
            try { action(); }
            finally { Directory.SetCurrentDirectory(current); }
        }

        [Fact]
        public void HolderFileHasTheHolderAsItsFirstType()
        {
            // Only the first type GetTypes returns is checked; it must derive from
            // AbstractAssemblyHolder.
            var types = System.Reflection.Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(PluginPath), "Plugin.Holder5.dll")).GetTypes();
            Assert.True(typeof(AbstractAssemblyHolder).IsAssignableFrom(types[0]));
        }
    }
}
