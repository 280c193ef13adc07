using System;
using personalplanner;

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

        public void SetInitialPassword(string password)
        {
            Hash myCrypto = new Hash("SHA512");
            passwordHash = myCrypto.Encrypt(password);
        }

        public bool CheckPassword(string oldpasshash, string password)
        {
            Hash myCrypto = new Hash("SHA512");
            string myHashedPassword = myCrypto.Encrypt(password);

            if (oldpasshash.Equals(myHashedPassword))
                return true;
            else return false;
        }

    }
}
