/*
 * Declares what a plugin manager offers for one plugin base type and its information type. It
 * lists available and loaded plugins, loads and unloads plugin assemblies by file name, path or
 * assembly, and reads plugin information. It also checks for and shows a dialog assembly serving a
 * given type, and creates a plugin from its type name.
 */
using System;
using System.Collections.Generic;
using System.Reflection;

namespace TELMEDOR.Lib.Plugin
{
    public interface IPluginManager<PluginType, PluginInformationType>
        where PluginType : Plugin
        where PluginInformationType : PluginInformation
    {
        List<PluginInformationType> GetLoadedPlugins();
        List<PluginInformationType> GetAvailablePlugins();
        List<string> GetAvailablePluginPaths();

        Assembly LoadPlugin(string filename);
        Assembly LoadPluginFromPath(string path);

        bool ReloadPlugins();

        bool UnloadPlugin(Assembly assembly);
        bool UnloadPlugin(string filename);
        bool UnloadAllPlugins();

        PluginInformationType GetPluginInformation(string filename);
        PluginInformationType GetPluginInformation(Assembly assembly);
        PluginInformationType GetPluginInformationFromPath(string path);

        bool ProvidesWinFormsFor(Type type);
        bool ProvidesWinFormsFor(object obj);
        object DisplayWinFormsFor(object obj);

        int Count { get; }

        PluginType GetPluginByName(string name);
    }
}
