/*
 * Checks one file's Authenticode signature from the command line. It prints VerifyFile's result
 * with the native trust status, error message and signer details, then the Trusted Publishers
 * check of the signer, and exits with the verifier's last result.
 */
using System;
using ElneRen.Authenticode;

namespace ElneRen.Authenticode.Example
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            if (args.Length != 1)
            {
                Console.WriteLine("Usage: mono ElneRen.Authenticode.Example.exe FILE");
                return 2;
            }

            AuthenticodeVerifier verifier = new AuthenticodeVerifier();
            Console.WriteLine("VerifyFile: " + verifier.VerifyFile(args[0]));
            Console.WriteLine("LastResult: " + verifier.LastResult);
            // Eight hex digits of the status's bits, e.g. -2146762496 prints 0x800B0100.
            Console.WriteLine("NativeTrustStatus: 0x" + verifier.NativeTrustStatus.ToString("X8"));
            Console.WriteLine("LastErrorMessage: " + verifier.LastErrorMessage);
            Console.WriteLine("SignerSubject: " + verifier.SignerSubject);
            Console.WriteLine("SignerIssuer: " + verifier.SignerIssuer);
            Console.WriteLine("SignerThumbprint: " + verifier.SignerThumbprint);
            Console.WriteLine("SignerCertificateSha256: " + verifier.SignerCertificateSha256);
            Console.WriteLine("CheckSignerInTrustedPublisher: " + verifier.CheckSignerInTrustedPublisher(args[0]));
            Console.WriteLine("LastErrorMessage: " + verifier.LastErrorMessage);
            // Read after CheckSignerInTrustedPublisher, which sets LastResult too, so the exit
            // code follows that call.
            return verifier.LastResult;
        }
    }
}
