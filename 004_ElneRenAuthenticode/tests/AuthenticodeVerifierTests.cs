/*
 * Builds signed, tampered, untrusted and unsigned copies of a PE once per test class with openssl
 * and osslsigncode, then drives AuthenticodeVerifier against them. A trusted signature passes and
 * fills the signer fields, while each bad file maps to its own result code and native status. The
 * Trusted Publishers requirement is switched by adding or removing the signer in the current
 * user's store. That store is shared by all tests of the class, so each test that depends on it
 * sets it first.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using ElneRen.Authenticode;
using Xunit;

namespace ElneRen.Authenticode.Tests
{
    /// <summary>
    /// Makes a test CA, a code-signing certificate and signed, tampered, untrusted and unsigned
    /// copies of a PE at run time; the wintrust stand-in trusts the test CA.
    /// </summary>
    public sealed class SignedFiles : IDisposable
    {
        /// <summary>
        /// One fresh directory per fixture holds the keys, certificates, signed copies and the
        /// user's certificate stores; Dispose removes it all.
        /// </summary>
        public readonly string Dir = Path.Combine(Path.GetTempPath(), "authenticode-" + Guid.NewGuid().ToString("N"));
        public readonly X509Certificate2 Signer;

        public SignedFiles()
        {
            Directory.CreateDirectory(Dir);
            // Mono keeps the current user's certificate stores under this config folder, so the
            // trust changes made by TrustSigner stay inside Dir.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Dir, "config"));
            // Names the CA certificate that the first openssl call below writes into Dir.
            Environment.SetEnvironmentVariable("WINTRUST_CAFILE", FilePath("ca.pem"));
            // Windows always has the machine's Trusted Publishers store; Mono makes it on a writable open.
            using (X509Store store = new X509Store(StoreName.TrustedPublisher, StoreLocation.LocalMachine))
                store.Open(OpenFlags.ReadWrite);

            File.WriteAllText(FilePath("ext.cnf"), "basicConstraints=CA:FALSE\nkeyUsage=digitalSignature\nextendedKeyUsage=codeSigning\n");
            // A self-signed CA valid for two days, with critical CA:TRUE and keyCertSign so that
            // it can issue the signer certificate.
            Run("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout ca.key -out ca.pem -days 2 -subj \"/CN=Test CA\""
                + " -addext basicConstraints=critical,CA:TRUE -addext keyUsage=keyCertSign");
            Run("openssl", "req -newkey rsa:2048 -nodes -keyout s.key -out s.csr -subj \"/O=Test/CN=Test Signer\"");
            // The CA issues the signer certificate with the extensions in ext.cnf; -CAcreateserial
            // writes the serial file openssl needs on first use.
            Run("openssl", "x509 -req -in s.csr -CA ca.pem -CAkey ca.key -CAcreateserial -out s.pem -days 2 -extfile ext.cnf");
            Run("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout u.key -out u.pem -days 2 -subj /CN=Self -addext extendedKeyUsage=codeSigning");

            // The assembly under test doubles as the PE file to sign.
            File.Copy(typeof(AuthenticodeVerifier).Assembly.Location, FilePath("unsigned.dll"));
            Run("osslsigncode", "sign -certs s.pem -key s.key -in unsigned.dll -out signed.dll");
            Run("osslsigncode", "sign -certs u.pem -key u.key -in unsigned.dll -out untrusted.dll");
            byte[] bytes = File.ReadAllBytes(FilePath("signed.dll"));
            // Flips one bit of the signed copy, so its content no longer matches the signed hash
            // while the signature block stays intact.
            bytes[0x400] ^= 1;
            File.WriteAllBytes(FilePath("tampered.dll"), bytes);
            Signer = new X509Certificate2(FilePath("s.pem"));
        }

        public string FilePath(string name)
        {
            return Path.Combine(Dir, name);
        }

        /// <summary>
        /// Edits the current user's Trusted Publishers store, not the machine store opened in the
        /// constructor.
        /// </summary>
        public void TrustSigner(bool trusted)
        {
            using (X509Store store = new X509Store(StoreName.TrustedPublisher, StoreLocation.CurrentUser))
            {
                store.Open(OpenFlags.ReadWrite);
                if (trusted)
                    store.Add(Signer);
                else
                    store.Remove(Signer);
            }
        }

        private void Run(string file, string arguments)
        {
            ProcessStartInfo info = new ProcessStartInfo(file, arguments)
            {
                WorkingDirectory = Dir,
                UseShellExecute = false,
                RedirectStandardOutput = true,
                RedirectStandardError = true
            };
            using (Process process = Process.Start(info))
            {
                // Both streams are read to the end before waiting, and their text goes into the
                // exception on a nonzero exit.
                string output = process.StandardOutput.ReadToEnd() + process.StandardError.ReadToEnd();
                process.WaitForExit();
                if (process.ExitCode != 0)
                    throw new InvalidOperationException(file + " " + arguments + ": " + output);
            }
        }

        public void Dispose()
        {
            Signer.Dispose();
            Directory.Delete(Dir, true);
        }
    }

    public class AuthenticodeVerifierTests : IClassFixture<SignedFiles>
    {
        private readonly SignedFiles files;
        /// <summary>
        /// A new verifier per test, since xUnit builds a new class instance for each test; only the
        /// fixture is shared.
        /// </summary>
        private readonly AuthenticodeVerifier verifier = new AuthenticodeVerifier();

        public AuthenticodeVerifierTests(SignedFiles files)
        {
            this.files = files;
        }

        [Fact]
        public void FileExistsTellsOnlyWhetherTheFileIsThere()
        {
            Assert.True(verifier.FileExists(files.FilePath("signed.dll")));
            Assert.False(verifier.FileExists(files.FilePath("none.dll")));
            // A blank path counts as missing rather than throwing.
            Assert.False(verifier.FileExists(" "));
        }

        [Fact]
        public void VerifyFileAcceptsATrustedPublisherAndFillsTheSigner()
        {
            files.TrustSigner(true);

            Assert.Equal(0, verifier.VerifyFile(files.FilePath("signed.dll")));
            Assert.Equal(0, verifier.LastResult);
            Assert.Equal(0, verifier.NativeTrustStatus);
            Assert.Contains("CN=Test Signer", verifier.SignerSubject);
            Assert.Equal("CN=Test CA", verifier.SignerIssuer);
            Assert.Equal(files.Signer.Thumbprint, verifier.SignerThumbprint);
            // Uppercase hex SHA-256 of the certificate's DER bytes, without separators.
            using (SHA256 sha256 = SHA256.Create())
                Assert.Equal(BitConverter.ToString(sha256.ComputeHash(files.Signer.RawData)).Replace("-", ""), verifier.SignerCertificateSha256);
        }

        [Fact]
        public void VerifyFileAsksForTheSignerInTrustedPublishersOnlyWhenRequired()
        {
            files.TrustSigner(false);

            // Without the signer in Trusted Publishers the default check fails, yet the signer
            // fields are still filled and a message is set.
            Assert.Equal(AuthenticodeVerifier.SignerNotInTrustedPublisher, verifier.VerifyFile(files.FilePath("signed.dll")));
            Assert.Contains("CN=Test Signer", verifier.SignerSubject);
            Assert.NotEmpty(verifier.LastErrorMessage);
            // With the arguments false, true, the same file passes, so that call does not require
            // the Trusted Publishers entry.
            Assert.Equal(0, verifier.VerifyFileWithOptions(files.FilePath("signed.dll"), false, true));
            Assert.Equal(0, verifier.LastResult);
        }

        [Theory]
        [InlineData("unsigned.dll", AuthenticodeVerifier.SignatureMissing, 0x800B0100)]
        [InlineData("tampered.dll", AuthenticodeVerifier.SignatureInvalid, 0x80096010)]
        [InlineData("untrusted.dll", AuthenticodeVerifier.CertificateUntrusted, 0x800B0109)]
        public void VerifyFileMapsTheTrustStatusAndLeavesTheSignerEmpty(string name, int expected, uint status)
        {
            // Trusting the signer makes sure these failures come from the file itself and not from
            // the publisher check.
            files.TrustSigner(true);

            Assert.Equal(expected, verifier.VerifyFile(files.FilePath(name)));
            Assert.Equal(expected, verifier.LastResult);
            // The uint literal is cast unchecked to the int the verifier reports: 0x800B0100
            // becomes -2146762496.
            Assert.Equal(unchecked((int)status), verifier.NativeTrustStatus);
            Assert.Contains(files.FilePath(name), verifier.LastErrorMessage);
            Assert.Equal(string.Empty, verifier.SignerSubject);
            Assert.Equal(string.Empty, verifier.SignerCertificateSha256);
        }

        [Fact]
        public void VerifyFileRejectsAnEmptyOrMissingPath()
        {
            // An empty path is an invalid argument, and a missing file is FileNotFound with its
            // path in the message.
            Assert.Equal(AuthenticodeVerifier.InvalidArgument, verifier.VerifyFile(""));
            Assert.Equal(AuthenticodeVerifier.FileNotFound, verifier.VerifyFile(files.FilePath("none.dll")));
            Assert.Equal(AuthenticodeVerifier.FileNotFound, verifier.LastResult);
            Assert.Contains(files.FilePath("none.dll"), verifier.LastErrorMessage);
        }

        [Fact]
        public void CheckSignerInTrustedPublisherLooksOnlyAtTheSignerCertificate()
        {
            files.TrustSigner(true);
            // The tampered file still passes here, because only the signer certificate is checked,
            // not the file's hash.
            Assert.Equal(0, verifier.CheckSignerInTrustedPublisher(files.FilePath("tampered.dll")));
            Assert.Equal(files.Signer.Thumbprint, verifier.SignerThumbprint);

            files.TrustSigner(false);
            Assert.Equal(AuthenticodeVerifier.SignerNotInTrustedPublisher, verifier.CheckSignerInTrustedPublisher(files.FilePath("signed.dll")));
            // An unsigned file has no signer to look up.
            Assert.Equal(AuthenticodeVerifier.SignatureMissing, verifier.CheckSignerInTrustedPublisher(files.FilePath("unsigned.dll")));
            Assert.Equal(AuthenticodeVerifier.SignatureMissing, verifier.LastResult);
        }
    }
}
