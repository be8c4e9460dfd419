''' <summary>
''' The plug-in library's holder for .NET Framework (one application domain a plug-in), which runs
''' under Mono here; the plug-in is a copy of Scanner.KeyenceScanner.dll.
''' </summary>
Public Class AssemblyHolderTests
    Public Sub New()
        Init()
    End Sub

    <Fact>
    Public Sub APluginLoadedFromBytesIsFoundAndUnloadedByItsPath()
        Dim plugin = Path.Combine(Work, "plugin.dll")
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(AssemblyHolderTests).Assembly.Location), "Scanner.KeyenceScanner.dll"), plugin, True)
        Dim holder As New TELMEDOR.Lib.Plugin.AssemblyHolder()
        Dim loaded = holder.LoadAssembly(plugin)
        Assert.True(holder.IsAssemblyLoaded(plugin))
        Assert.Same(loaded, holder.LoadAssembly(plugin))
        Assert.True(holder.UnloadAssembly(plugin))
        Assert.False(holder.IsAssemblyLoaded(plugin))
    End Sub
End Class
