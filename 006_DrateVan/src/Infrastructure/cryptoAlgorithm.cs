/*
 * Enumerates two hash algorithm choices, numbered explicitly from 1 upward.
 */
using System.Security.Cryptography;
using System.Web;

namespace DrateVan.Infrastructure
{
    public enum cryptoAlgorithm
    {
        SHA_1 = 1,
        MD5 = 2,
    }
}
