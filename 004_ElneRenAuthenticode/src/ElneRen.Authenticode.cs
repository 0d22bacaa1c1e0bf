/*
 * Verifies the Authenticode signature of a file on disk and reports the outcome to COM clients as
 * a numeric result code plus readable state. A caller invokes VerifyFile, VerifyFileWithOptions or
 * CheckSignerInTrustedPublisher; each clears the previous state, checks the path, and may ask
 * WinVerifyTrust for a trust verdict. It then extracts the signer certificate and optionally
 * requires that exact certificate to be present in a Trusted Publishers store. The returned code
 * is also kept in LastResult, with message, native status and signer details in the other
 * properties, so a client reads them after the call and before the next one overwrites them.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;

namespace ElneRen.Authenticode
{
    /// <summary>
    /// Dual interface, so both early-bound and script (IDispatch) clients can call it; the
    /// VariantBool attributes marshal booleans as COM VARIANT_BOOL.
    /// </summary>
    [ComVisible(true)]
    [Guid("64E75C7F-C11F-445E-A711-50A64CC13377")]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface IAuthenticodeVerifier
    {
        bool FileExists(string filePath);

        int VerifyFile(string filePath);

        int VerifyFileWithOptions(
            string filePath,
            [MarshalAs(UnmanagedType.VariantBool)] bool requireTrustedPublisher,
            [MarshalAs(UnmanagedType.VariantBool)] bool checkRevocation);

        int CheckSignerInTrustedPublisher(string filePath);

        /// <summary>
        /// These properties only reflect the most recent verification call on this instance and are
        /// reset at the start of every call.
        /// </summary>
        int LastResult { get; }
        int NativeTrustStatus { get; }
        string LastErrorMessage { get; }
        string SignerSubject { get; }
        string SignerIssuer { get; }
        string SignerThumbprint { get; }
        string SignerCertificateSha256 { get; }
    }

    [ComVisible(true)]
    [Guid("494A1CAD-94D2-4590-8A67-B93E077B3818")]
    [ProgId("ElneRen.AuthenticodeVerifier")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComDefaultInterface(typeof(IAuthenticodeVerifier))]
    public sealed class AuthenticodeVerifier : IAuthenticodeVerifier
    {
        /// <summary>
        /// Result codes fall into groups: 0 success, 1x input problems, 2x signature or Windows
        /// trust failures, 3x signer certificate problems, 90 unexpected exceptions.
        /// </summary>
        public const int Success = 0;
        public const int InvalidArgument = 10;
        public const int FileNotFound = 11;
        public const int SignatureMissing = 20;
        public const int SignatureInvalid = 21;
        public const int CertificateUntrusted = 22;
        public const int CertificateRevoked = 23;
        public const int CertificateExpired = 24;
        public const int CertificateWrongUsage = 25;
        public const int RevocationCheckFailed = 26;
        public const int TrustCheckFailed = 29;
        public const int SignerCertificateUnavailable = 30;
        public const int SignerNotInTrustedPublisher = 31;
        public const int InternalError = 90;

        public int LastResult { get; private set; }
        public int NativeTrustStatus { get; private set; }
        public string LastErrorMessage { get; private set; }
        public string SignerSubject { get; private set; }
        public string SignerIssuer { get; private set; }
        public string SignerThumbprint { get; private set; }
        public string SignerCertificateSha256 { get; private set; }

        /// <summary>
        /// Resetting here means that before any call the strings are empty rather than null, which
        /// COM callers would otherwise receive.
        /// </summary>
        public AuthenticodeVerifier()
        {
            ResetResult();
        }

        /// <summary>
        /// Pure check with no side effects on the result properties, unlike the other methods.
        /// </summary>
        public bool FileExists(string filePath)
        {
            return !string.IsNullOrWhiteSpace(filePath) && File.Exists(filePath);
        }

        /// <summary>
        /// Default policy is the strictest one: signer must be in Trusted Publishers and revocation
        /// is checked for the whole chain.
        /// </summary>
        public int VerifyFile(string filePath)
        {
            return VerifyFileWithOptions(filePath, true, true);
        }

        public int VerifyFileWithOptions(string filePath, bool requireTrustedPublisher, bool checkRevocation)
        {
            ResetResult();

            try
            {
                string fullPath;
                int validation = ValidatePath(filePath, out fullPath);
                if (validation != Success)
                    return validation;

                // Windows trust is evaluated first; any failure returns immediately, so the signer
                // properties stay empty for a file that fails this step.
                int trustResult = VerifyWindowsTrust(fullPath, checkRevocation);
                if (trustResult != Success)
                    return trustResult;

                // The signer is read only after WinVerifyTrust accepted the file, and the using
                // block disposes the certificate on every exit path, including the early returns
                // inside it.
                using (X509Certificate2 signer = ReadSignerCertificate(fullPath))
                {
                    if (signer == null)
                        return SetResult(SignerCertificateUnavailable, "Не вдалося отримати сертифікат підписувача файла.");

                    SetSignerInformation(signer);

                    // Matching is by exact certificate bytes, so a different certificate from the
                    // same publisher or a renewed one does not match.
                    if (requireTrustedPublisher && !IsInTrustedPublisher(signer))
                        return SetResult(SignerNotInTrustedPublisher, "Підпис чинний, але сертифікат підписувача не встановлений у Trusted Publishers.");
                }

                return SetResult(Success, "Цифровий підпис файла перевірено успішно.");
            }
            catch (Exception ex)
            {
                // Any exception from path handling, certificate reading or store access becomes
                // InternalError, with the exception text appended to the message.
                return SetResult(InternalError, "Помилка перевірки цифрового підпису: " + ex.Message);
            }
        }

        /// <summary>
        /// Skips WinVerifyTrust entirely, so NativeTrustStatus stays 0 and an invalid or untrusted
        /// signature can still return Success if the embedded certificate is in the store.
        /// </summary>
        public int CheckSignerInTrustedPublisher(string filePath)
        {
            ResetResult();

            try
            {
                string fullPath;
                int validation = ValidatePath(filePath, out fullPath);
                if (validation != Success)
                    return validation;

                using (X509Certificate2 signer = ReadSignerCertificate(fullPath))
                {
                    if (signer == null)
                        return SetResult(SignerCertificateUnavailable, "У файлі не знайдено сертифікат підписувача.");

                    SetSignerInformation(signer);

                    if (!IsInTrustedPublisher(signer))
                        return SetResult(SignerNotInTrustedPublisher, "Сертифікат підписувача не встановлений у Trusted Publishers.");
                }

                return SetResult(Success, "Сертифікат підписувача встановлений у Trusted Publishers.");
            }
            catch (CryptographicException)
            {
                // Any CryptographicException in this method, such as CreateFromSignedFile raising
                // one for an unsigned file, is reported as SignatureMissing; the message uses the
                // path as the caller passed it, not the full path.
                return SetResult(SignatureMissing, "У файлі " + filePath + " відсутній цифровий підпис.");
            }
            catch (Exception ex)
            {
                return SetResult(InternalError, "Помилка читання сертифіката: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns Success without calling SetResult, so LastResult and LastErrorMessage are left
        /// at their reset values on the success path.
        /// </summary>
        private int ValidatePath(string filePath, out string fullPath)
        {
            fullPath = string.Empty;

            if (string.IsNullOrWhiteSpace(filePath))
                return SetResult(InvalidArgument, "Не вказано шлях до файла.");

            // Relative paths resolve against the process current directory, and the absolute form
            // is what later steps and messages use.
            fullPath = Path.GetFullPath(filePath);

            if (!File.Exists(fullPath))
                return SetResult(FileNotFound, "Файл не знайдено: " + fullPath);

            return Success;
        }

        /// <summary>
        /// Runs WinVerifyTrust with the generic verify action, no UI, and file-based input, and
        /// translates its status to a result code.
        /// </summary>
        private int VerifyWindowsTrust(string filePath, bool checkRevocation)
        {
            NativeMethods.WinTrustFileInfo fileInfo = new NativeMethods.WinTrustFileInfo
            {
                cbStruct = (uint)Marshal.SizeOf(typeof(NativeMethods.WinTrustFileInfo)),
                pcwszFilePath = filePath,
                hFile = IntPtr.Zero,
                pgKnownSubject = IntPtr.Zero
            };

            // The file info structure must live in unmanaged memory because WinTrustData refers to
            // it only through the pFile pointer.
            IntPtr fileInfoPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(fileInfo));
            bool fileInfoPtrAllocated = false;

            try
            {
                Marshal.StructureToPtr(fileInfo, fileInfoPtr, false);
                // Set only after StructureToPtr succeeds, so the finally block frees the marshaled
                // path string only when it was actually written.
                fileInfoPtrAllocated = true;

                NativeMethods.WinTrustData trustData = new NativeMethods.WinTrustData
                {
                    cbStruct = (uint)Marshal.SizeOf(typeof(NativeMethods.WinTrustData)),
                    pPolicyCallbackData = IntPtr.Zero,
                    pSipClientData = IntPtr.Zero,
                    dwUiChoice = NativeMethods.WtdUiNone,
                    fdwRevocationChecks = checkRevocation ? NativeMethods.WtdRevokeWholeChain : NativeMethods.WtdRevokeNone,
                    dwUnionChoice = NativeMethods.WtdChoiceFile,
                    pFile = fileInfoPtr,
                    dwStateAction = NativeMethods.WtdStateActionVerify,
                    hWvtStateData = IntPtr.Zero,
                    pwszUrlReference = IntPtr.Zero,
                    dwProvFlags = checkRevocation
                        ? NativeMethods.WtdRevocationCheckChainExcludeRoot | NativeMethods.WtdDisableMd2Md4
                        : NativeMethods.WtdRevocationCheckNone | NativeMethods.WtdDisableMd2Md4,
                    dwUiContext = NativeMethods.WtdUiContextInstall,
                    pSignatureSettings = IntPtr.Zero
                };

                Guid actionId = NativeMethods.WinTrustActionGenericVerifyV2;
                int status = NativeMethods.WinVerifyTrust(IntPtr.Zero, ref actionId, ref trustData);
                // The verify status is captured before the close call, whose return value is
                // ignored.
                NativeTrustStatus = status;

                // A second call with the close action releases the state handle the verify call
                // left in hWvtStateData.
                trustData.dwStateAction = NativeMethods.WtdStateActionClose;
                NativeMethods.WinVerifyTrust(IntPtr.Zero, ref actionId, ref trustData);

                return MapTrustStatus(status, filePath);
            }
            finally
            {
                if (fileInfoPtrAllocated)
                    Marshal.DestroyStructure(fileInfoPtr, typeof(NativeMethods.WinTrustFileInfo));

                // The unmanaged block is freed even when StructureToPtr throws.
                Marshal.FreeCoTaskMem(fileInfoPtr);
            }
        }

        /// <summary>
        /// Groups known WinVerifyTrust failure codes into this class's result codes; unrecognized
        /// codes become TrustCheckFailed with the raw code in the message.
        /// </summary>
        private int MapTrustStatus(int status, string filePath)
        {
            if (status == Success)
                return Success;

            // The unchecked cast keeps the bit pattern of a negative status, so the uint case
            // labels can match; for example -1 becomes 0xFFFFFFFF.
            uint rawStatus = unchecked((uint)status);
            int result;
            switch (rawStatus)
            {
                case 0x80096002:
                case 0x800B0100:
                    result = SetResult(SignatureMissing, "У файлі " + filePath + " відсутній цифровий підпис.");
                    break;
                case 0x80096004:
                case 0x80096005:
                case 0x80096010:
                    result = SetResult(SignatureInvalid, "Цифровий підпис файла " + filePath + " пошкоджений або недійсний.");
                    break;
                case 0x800B0004:
                case 0x800B0109:
                case 0x800B010A:
                case 0x800B0111:
                    result = SetResult(CertificateUntrusted, "Windows не довіряє сертифікату підписувача у файлі " + filePath + ".");
                    break;
                case 0x80092010:
                case 0x800B010C:
                    result = SetResult(CertificateRevoked, "Сертифікат підписувача відкликаний у файлі " + filePath + ".");
                    break;
                case 0x800B0101:
                    result = SetResult(CertificateExpired, "Строк дії сертифіката або мітки часу завершився у файлі " + filePath + ".");
                    break;
                case 0x800B0106:
                case 0x800B0110:
                    result = SetResult(CertificateWrongUsage, "Сертифікат не дозволено використовувати для підписування коду у файлі " + filePath + ".");
                    break;
                case 0x80092013:
                case 0x800B010E:
                    result = SetResult(RevocationCheckFailed, "Не вдалося перевірити, чи відкликаний сертифікат у файлі " + filePath + ".");
                    break;
                default:
                    // X8 formats eight uppercase hex digits with leading zeros, so status 1 is
                    // shown as 0x00000001.
                    result = SetResult(TrustCheckFailed, "Windows відхилила цифровий підпис у файлі " + filePath + ". Код: 0x" + rawStatus.ToString("X8") + ".");
                    break;
            }

            return result;
        }

        /// <summary>
        /// Returns the certificate embedded in the file's signature without validating it; the
        /// caller owns and disposes the returned X509Certificate2.
        /// </summary>
        private static X509Certificate2 ReadSignerCertificate(string filePath)
        {
            X509Certificate signedFileCert = X509Certificate.CreateFromSignedFile(filePath);

            try
            {
                return new X509Certificate2(signedFileCert);
            }
            finally
            {
                // The new X509Certificate2 holds its own copy of the certificate, so the temporary
                // object can be released once the copy exists.
                signedFileCert.Reset();
            }
        }

        /// <summary>
        /// Empty strings replace nulls so COM clients always get a string; the SHA-256 hash is
        /// taken over the DER-encoded certificate, not the file.
        /// </summary>
        private void SetSignerInformation(X509Certificate2 signer)
        {
            SignerSubject = signer.Subject ?? string.Empty;
            SignerIssuer = signer.Issuer ?? string.Empty;
            SignerThumbprint = signer.Thumbprint ?? string.Empty;

            using (System.Security.Cryptography.SHA256 sha256 = System.Security.Cryptography.SHA256.Create())
            {
                SignerCertificateSha256 = ToHex(sha256.ComputeHash(signer.RawData));
            }
        }

        /// <summary>
        /// The machine store is checked first; the current user store is opened only if the machine
        /// store has no match.
        /// </summary>
        private static bool IsInTrustedPublisher(X509Certificate2 signer)
        {
            return IsInTrustedPublisher(signer, StoreLocation.LocalMachine)
                || IsInTrustedPublisher(signer, StoreLocation.CurrentUser);
        }

        private static bool IsInTrustedPublisher(X509Certificate2 signer, StoreLocation location)
        {
            using (X509Store store = new X509Store(StoreName.TrustedPublisher, location))
            {
                // OpenExistingOnly prevents creating the store when it does not exist.
                store.Open(OpenFlags.OpenExistingOnly);
                X509Certificate2Collection certificates = store.Certificates;

                foreach (X509Certificate2 certificate in certificates)
                {
                    if (EqualBytes(certificate.RawData, signer.RawData))
                        return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Returns true for the same reference or for equal-length arrays with identical contents;
        /// null or differing lengths give false.
        /// </summary>
        private static bool EqualBytes(byte[] left, byte[] right)
        {
            if (ReferenceEquals(left, right))
                return true;

            if (left == null || right == null || left.Length != right.Length)
                return false;

            // Differences are OR-accumulated across every byte instead of returning at the first
            // mismatch, so the loop always runs over the whole array.
            int difference = 0;
            for (int i = 0; i < left.Length; i++)
                difference |= left[i] ^ right[i];

            return difference == 0;
        }

        /// <summary>
        /// Each byte yields two uppercase hex digits, high nibble first; 0x3C becomes "3C", so a
        /// 32-byte SHA-256 hash yields 64 characters.
        /// </summary>
        private static string ToHex(byte[] bytes)
        {
            char[] chars = new char[bytes.Length * 2];
            const string alphabet = "0123456789ABCDEF";

            for (int i = 0; i < bytes.Length; i++)
            {
                chars[i * 2] = alphabet[bytes[i] >> 4];
                chars[i * 2 + 1] = alphabet[bytes[i] & 0xF];
            }

            return new string(chars);
        }

        /// <summary>
        /// Records the code and message together and returns the code, so callers can write return
        /// SetResult(...) in one step.
        /// </summary>
        private int SetResult(int result, string message)
        {
            LastResult = result;
            LastErrorMessage = message ?? string.Empty;
            return result;
        }

        /// <summary>
        /// Clears every result property, including NativeTrustStatus, so values from a previous
        /// call never leak into the next one.
        /// </summary>
        private void ResetResult()
        {
            LastResult = Success;
            NativeTrustStatus = 0;
            LastErrorMessage = string.Empty;
            SignerSubject = string.Empty;
            SignerIssuer = string.Empty;
            SignerThumbprint = string.Empty;
            SignerCertificateSha256 = string.Empty;
        }
    }

    /// <summary>
    /// Declarations for calling WinVerifyTrust from wintrust.dll; the constant values and structure
    /// layouts have to match what the native API expects.
    /// </summary>
    internal static class NativeMethods
    {
        internal const uint WtdUiNone = 2;
        internal const uint WtdRevokeNone = 0;
        internal const uint WtdRevokeWholeChain = 1;
        internal const uint WtdChoiceFile = 1;
        internal const uint WtdStateActionVerify = 1;
        internal const uint WtdStateActionClose = 2;
        internal const uint WtdRevocationCheckNone = 0x00000010;
        internal const uint WtdRevocationCheckChainExcludeRoot = 0x00000080;
        internal const uint WtdDisableMd2Md4 = 0x00002000;
        internal const uint WtdUiContextInstall = 1;

        internal static readonly Guid WinTrustActionGenericVerifyV2 =
            new Guid("00AAC56B-CD44-11D0-8CC2-00C04FC295EE");

        /// <summary>
        /// Sequential Unicode layout, with the path marshaled as a wide string pointer that
        /// StructureToPtr allocates and DestroyStructure frees.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct WinTrustFileInfo
        {
            internal uint cbStruct;
            [MarshalAs(UnmanagedType.LPWStr)]
            internal string pcwszFilePath;
            internal IntPtr hFile;
            internal IntPtr pgKnownSubject;
        }

        /// <summary>
        /// Field order and sizes mirror the native trust data structure; cbStruct tells the API
        /// which size the caller used, and pFile stands in for the native union.
        /// </summary>
        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        internal struct WinTrustData
        {
            internal uint cbStruct;
            internal IntPtr pPolicyCallbackData;
            internal IntPtr pSipClientData;
            internal uint dwUiChoice;
            internal uint fdwRevocationChecks;
            internal uint dwUnionChoice;
            internal IntPtr pFile;
            internal uint dwStateAction;
            internal IntPtr hWvtStateData;
            internal IntPtr pwszUrlReference;
            internal uint dwProvFlags;
            internal uint dwUiContext;
            internal IntPtr pSignatureSettings;
        }

        /// <summary>
        /// Returns 0 when the file is trusted, otherwise a failure status that MapTrustStatus
        /// translates; trustData is passed by reference because the verify call writes the state
        /// handle back into it.
        /// </summary>
        [DllImport("wintrust.dll", EntryPoint = "WinVerifyTrust", ExactSpelling = true)]
        internal static extern int WinVerifyTrust(
            IntPtr hwnd,
            [In] ref Guid actionId,
            [In, Out] ref WinTrustData trustData);
    }
}
