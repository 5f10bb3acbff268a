using System;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Windows.Forms;
using WebApplication1TowzinTonage;

namespace TozinPelledor
{
    static class Program
    {
        // Usage: WebApplication1TowzinTonage.exe USER PASS   (the site user name and password)
        [STAThread]
        static void Main(string[] args)
        {
            frmMain.xUser = args[0];
            frmMain.xPass = args[1];
            Application.EnableVisualStyles();
            Application.Run(new frmAutomaticTamdid());
        }
    }

    // The main window of the weighing program; the renewal form reads only the site login.
    public class frmMain : Form
    {
        public static string xUser;
        public static string xPass;
    }

    public static class ClassApp
    {
        // AES-256 in CBC mode, the key derived from the given key with a random salt; the result
        // is salt, IV and cipher text in Base64.
        public static string Encrypt(string text, string key)
        {
            byte[] salt = new byte[16];
            using (RandomNumberGenerator random = RandomNumberGenerator.Create())
                random.GetBytes(salt);
            using (var derived = new Rfc2898DeriveBytes(key, salt, 10000))
            using (Aes aes = Aes.Create())
            {
                aes.Key = derived.GetBytes(32);
                byte[] plain = Encoding.UTF8.GetBytes(text);
                using (ICryptoTransform encryptor = aes.CreateEncryptor())
                    return Convert.ToBase64String(salt.Concat(aes.IV).Concat(encryptor.TransformFinalBlock(plain, 0, plain.Length)).ToArray());
            }
        }
    }
}
