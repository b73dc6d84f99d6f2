// Stand-in for the maker's EncryptionLib: the authentication crypto that A7 drives ask for. The real keys and
// algorithm are the maker's and are not here, so this class takes the key ID it is given and answers every
// crypto call with the error code "not available" and an empty out-buffer: authentication stays in force and fails, as it does where
// the library is missing.
namespace EncryptionLib
{
    public class EncryptDllClass
    {
        /// <summary>The return code of a call that this stand-in cannot carry out.</summary>
        public const uint ErrorNotAvailable = 0xFFFFFFFF;

        public uint CRYPT_SetID(string keyId)
        {
            return 0;
        }

        public uint CRYPT_CharengeReqCmd(ref byte[] challenge, ref byte[] response)
        {
            response = new byte[0];
            return ErrorNotAvailable;
        }

        public uint CRYPT_EncryptionCmdCrypt(ref byte[] data, ref byte[] encrypted)
        {
            encrypted = new byte[0];
            return ErrorNotAvailable;
        }

        public uint CRYPT_EncryptionCmdDecrypt(ref byte[] data, ref byte[] decrypted)
        {
            decrypted = new byte[0];
            return ErrorNotAvailable;
        }
    }
}
