using System.Runtime.InteropServices;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// No CharSet is given, so every string here is marshalled as ANSI text, as in ProfIOCore.
    /// </summary>
    class IniFileIO
    {
        private const string PIC_IMPORT_DLLNAME = "KERNEL32.DLL";

        // Profile I/O: the key's integer, or nDefault when the file, section or key is missing
        [DllImport(PIC_IMPORT_DLLNAME)]
        public static extern uint GetPrivateProfileInt(string lpAppName, string lpKeyName, int nDefault, string lpFileName);
    }
}
