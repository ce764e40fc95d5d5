// Stand-in for Autoupdater.NET, which the package registry does not serve. An updater that
// downloads and installs new versions is not rebuilt: Start does nothing.
namespace AutoUpdaterDotNET
{
    public static class AutoUpdater
    {
        public static void Start(string appCast)
        {
        }
    }
}
