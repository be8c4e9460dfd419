using System;
using TELMEDOR.Lib.Scanner;

// Lists the scanner plug-ins beside this program and creates one by name.
var manager = new ScannerManager();
foreach (var plugin in manager.GetAvailablePlugins())
    Console.WriteLine(plugin);
var name = args.Length > 0 ? args[0] : "KeyenceScanner";
var scanner = manager.GetPluginByName(name);
Console.WriteLine(scanner is null ? $"No plug-in {name}" : $"Created {scanner.GetType().FullName} {scanner.Version}");
