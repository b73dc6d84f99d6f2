// Install step: writes into Mono's registry (its machine store, HKEY_LOCAL_MACHINE) the values that
// the Windows installers of the .NET Framework 4.8 and of Windows Data Access Components write, and
// that the main program's start checks read (GLB_GetDotNETFrameworkInstallCheck,
// GLB_GetDataAccessInstallCheck). Run once by stubs/install/install.sh, as an installer is.
using Microsoft.Win32;

static class InstallRegistry
{
    static int Main()
    {
        using (var k = Registry.LocalMachine.CreateSubKey(@"Software\Microsoft\NET Framework Setup\NDP\v4\Full"))
        {
            k.SetValue("Release", 528040, RegistryValueKind.DWord);
            k.SetValue("Version", "4.8.03761");
            k.SetValue("Install", 1, RegistryValueKind.DWord);
        }
        using (var k = Registry.LocalMachine.CreateSubKey(@"Software\Microsoft\DataAccess"))
        {
            k.SetValue("FullInstallVer", "6.3.9600.16384");
            k.SetValue("Version", "6.3.9600.16384");
        }
        System.Console.WriteLine("registry: .NET Framework 4.8 and Data Access values written");
        return 0;
    }
}
