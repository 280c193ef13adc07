/*
 * Holds a password hash string and either produces it or checks a password against it.
 * SetInitialPassword writes a salted PBKDF2 value into PasswordHash. CheckPassword rebuilds a
 * candidate in the same format as the stored hash it is given and compares the two strings.
 */
using System;
using System.Security.Cryptography;

namespace personalplanner
{
    public class Password
    {
        // values to save
        string passwordHash;
        string passwordKey;

        public Password()
        {
            passwordHash = null;
            passwordKey = null;
        }

        public string PasswordKey
        {
            get { return passwordKey; }
            set { passwordKey = value; }
        }

        public string PasswordHash
        {
            get { return passwordHash; }
            set { passwordHash = value; }
        }

        // Stored as "salt:hash" (both Base64): a random salt, stretched with PBKDF2.
        public void SetInitialPassword(string password)
        {
            byte[] salt = new byte[16];
            new RNGCryptoServiceProvider().GetBytes(salt);
            // A 16-byte salt encodes to 24 Base64 characters and the 64 derived bytes to 88, so
            // the stored value is 24 + 1 + 88 = 113 characters.
            passwordHash = Convert.ToBase64String(salt) + ":" + Convert.ToBase64String(new Rfc2898DeriveBytes(password, salt, 10000).GetBytes(64));
        }

        // A stored hash with no salt is a single SHA512, as stored before salting.
        public bool CheckPassword(string oldpasshash, string password)
        {
            Hash myCrypto = new Hash("SHA512");
            string myHashedPassword = myCrypto.Encrypt(password);
            // Base64 never contains ':', so the first colon splits the salt from the hash. An
            // unsalted SHA512 string has no colon, IndexOf returns −1, and the plain hash computed
            // above is what gets compared. A null stored hash throws here.
            int colon = oldpasshash.IndexOf(':');
            if (colon > 0)
                myHashedPassword = oldpasshash.Substring(0, colon + 1) + Convert.ToBase64String(new Rfc2898DeriveBytes(password, Convert.FromBase64String(oldpasshash.Substring(0, colon)), 10000).GetBytes(64));

            // The comparison is an exact, case-sensitive string match against the whole stored
            // value.
            return oldpasshash.Equals(myHashedPassword);
        }

    }
}
