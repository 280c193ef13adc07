/*
 * Wraps a .NET HashAlgorithm that is chosen at construction: SHA-1 by default, or one picked by
 * enum or by CryptoConfig name. Encrypt returns the Base64 text of a string's digest. Password
 * uses the name form with "SHA512" for its unsalted format.
 */
using System;
using System.Security.Cryptography;
using System.Text;

namespace personalplanner
{
	public class Hash
	{
        public enum ServiceProviderEnum
        {
            SHA1,
            SHA256,
            SHA384,
            SHA512,
            MD5,
        };

        private HashAlgorithm mCryptoService;

        public Hash()
		{
                        mCryptoService = new SHA1Managed();

		}

        public Hash(ServiceProviderEnum serviceProvider)
        {
            // There is no default branch, so a value outside the five listed leaves mCryptoService
            // null, and Encrypt then fails.
            switch (serviceProvider)
            {
                case ServiceProviderEnum.MD5:
                    mCryptoService = new MD5CryptoServiceProvider();
                    break;
                case ServiceProviderEnum.SHA1:
                    mCryptoService = new SHA1Managed();
                    break;
                case ServiceProviderEnum.SHA256:
                    mCryptoService = new SHA256Managed();
                    break;
                case ServiceProviderEnum.SHA384:
                    mCryptoService = new SHA384Managed();
                    break;
                case ServiceProviderEnum.SHA512:
                    mCryptoService = new SHA512Managed();
                    break;
            }
        }

        public Hash(string serviceProviderName)
        {
            // ToUpper lets "sha512" resolve as well. CreateFromName returns null for an unknown
            // name, so the failure appears only later in Encrypt.
            mCryptoService = (HashAlgorithm)CryptoConfig.CreateFromName(serviceProviderName.ToUpper());
        }

        public virtual string Encrypt(string plainText)
        {
            byte[] plainTextBytes;
            byte[] hash;
            // Encoding.ASCII turns each non-ASCII character into '?' before hashing.
            plainTextBytes = System.Text.Encoding.ASCII.GetBytes(plainText);
            hash = mCryptoService.ComputeHash(plainTextBytes);
            // For SHA512 the 64-byte digest becomes 88 Base64 characters.
            return Convert.ToBase64String(hash, 0, hash.Length);
        }
    }
}
