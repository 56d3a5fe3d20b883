// Stand-in for the outside obfuscation library "Obfuscator" (class hlpObf) that the APPBASE
// program calls to decode its licence key (lic.txt) and stored passwords. The library itself
// cannot be had; this stand-in holds no decoder: it decodes nothing and gives no text back, so no
// licence or password ever matches and the program's checks always refuse.
namespace Obfuscator
{
    public class hlpObf
    {
        /// <summary>Decodes nothing: returns null for every input.</summary>
        public static string randomDecrypt(string psText)
        {
            return null;
        }
    }
}
