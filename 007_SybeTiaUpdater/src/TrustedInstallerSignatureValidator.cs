/*
 * Checks that an installer file carries a valid Authenticode signature from one pinned
 * certificate. AuthenticodeWinTrust asks WinVerifyTrust to verify the file and keeps the provider
 * state open. It then walks that state to copy out the first signer's certificate and closes the
 * state again. Validate compares that certificate's thumbprint with the pinned value and then
 * builds an X509 chain with online revocation. Every failure, thrown or not, comes back as a
 * SignatureValidationResult rather than an exception.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.Versioning;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;

namespace SybeTia.Updater;

[SupportedOSPlatform("windows")]
internal static class AuthenticodeWinTrust
{
    private const uint WTD_UI_NONE = 2;
    private const uint WTD_REVOKE_NONE = 0;
    private const uint WTD_CHOICE_FILE = 1;
    private const uint WTD_STATEACTION_IGNORE = 0;
    private const uint WTD_STATEACTION_VERIFY = 1;
    private const uint WTD_STATEACTION_CLOSE = 2;
    private const uint WTD_PROV_FLAGS = 0x00000010;
    private const uint WTD_SAFER_FLAG = 0x00000100;
    private const uint ERROR_SUCCESS = 0;
    /// <summary>
    /// Both the verify call and the close call pass this same action id.
    /// </summary>
    private static readonly Guid WintrustActionGenericVerifyV2 = new("00AAC56B-CD44-11d0-8CC2-00C04FC295EE");

    /// <summary>
    /// On success it returns a certificate built from bytes copied into managed memory, so it stays
    /// usable after the native state is closed in finally. Any nonzero WinVerifyTrust status throws
    /// CryptographicException before a certificate is extracted.
    /// </summary>
    public static X509Certificate2 GetSignerCertificate(string filePath)
    {
        if (!OperatingSystem.IsWindows())
        {
            throw new PlatformNotSupportedException("Authenticode verification is only supported on Windows.");
        }

        WINTRUST_FILE_INFO fileInfo = new(filePath);
        IntPtr pFileInfo = IntPtr.Zero;
        WINTRUST_DATA wintrustData = new();

        try
        {
            // WINTRUST_DATA reaches the file info only through the pFile pointer, so it is
            // marshalled into unmanaged memory. StructureToPtr also allocates a native copy of the
            // path string.
            pFileInfo = Marshal.AllocHGlobal(Marshal.SizeOf<WINTRUST_FILE_INFO>());
            Marshal.StructureToPtr(fileInfo, pFileInfo, false);

            wintrustData.cbStruct = (uint)Marshal.SizeOf<WINTRUST_DATA>();
            wintrustData.dwUIChoice = WTD_UI_NONE;
            wintrustData.fdwRevocationChecks = WTD_REVOKE_NONE;
            wintrustData.dwUnionChoice = WTD_CHOICE_FILE;
            wintrustData.pFile = pFileInfo;
            // VERIFY leaves the provider state open in hWVTStateData so ExtractSignerCertificate
            // can read the signer. That state must later be released by the CLOSE call.
            wintrustData.dwStateAction = WTD_STATEACTION_VERIFY;
            wintrustData.dwProvFlags = WTD_PROV_FLAGS | WTD_SAFER_FLAG;

            uint result = WinVerifyTrust(IntPtr.Zero, WintrustActionGenericVerifyV2, ref wintrustData);
            if (result != ERROR_SUCCESS)
            {
                throw new CryptographicException($"WinVerifyTrust failed. HRESULT: 0x{result:X8}");
            }

            return ExtractSignerCertificate(wintrustData.hWVTStateData);
        }
        finally
        {
            // The close call runs even when verification failed or the extraction threw. It reuses
            // the same struct so the handle in hWVTStateData is released, and its status is
            // discarded.
            wintrustData.dwStateAction = WTD_STATEACTION_CLOSE;
            _ = WinVerifyTrust(IntPtr.Zero, WintrustActionGenericVerifyV2, ref wintrustData);

            // DestroyStructure frees the native path string that StructureToPtr allocated, before
            // the block itself is freed. Both steps are skipped if allocation never happened.
            if (pFileInfo != IntPtr.Zero)
            {
                Marshal.DestroyStructure<WINTRUST_FILE_INFO>(pFileInfo);
                Marshal.FreeHGlobal(pFileInfo);
            }
        }
    }

    /// <summary>
    /// Follows the pointers from the open state to the provider data, then to the primary signer
    /// (index 0, not a countersigner), then to that signer's first chain element and its
    /// CERT_CONTEXT. It throws CryptographicException at the first null or empty link.
    /// </summary>
    private static X509Certificate2 ExtractSignerCertificate(IntPtr hWvtStateData)
    {
        if (hWvtStateData == IntPtr.Zero)
        {
            throw new CryptographicException("WinTrust state data is invalid.");
        }

        IntPtr providerData = WTHelperProvDataFromStateData(hWvtStateData);
        if (providerData == IntPtr.Zero)
        {
            throw new CryptographicException("Failed to access WinTrust provider data.");
        }

        IntPtr signerInfo = WTHelperGetProvSignerFromChain(providerData, 0, false, 0);
        if (signerInfo == IntPtr.Zero)
        {
            throw new CryptographicException("No Authenticode signer found.");
        }

        CRYPT_PROVIDER_SGNR signer = Marshal.PtrToStructure<CRYPT_PROVIDER_SGNR>(signerInfo);
        if (signer.csCertChain == 0 || signer.pasCertChain == IntPtr.Zero)
        {
            throw new CryptographicException("Signer certificate chain is empty.");
        }

        CRYPT_PROVIDER_CERT cert = Marshal.PtrToStructure<CRYPT_PROVIDER_CERT>(signer.pasCertChain);
        if (cert.pCert == IntPtr.Zero)
        {
            throw new CryptographicException("Signer certificate context is missing.");
        }

        CERT_CONTEXT certContext = Marshal.PtrToStructure<CERT_CONTEXT>(cert.pCert);
        if (certContext.cbCertEncoded <= 0 || certContext.pbCertEncoded == IntPtr.Zero)
        {
            throw new CryptographicException("Signer certificate is invalid.");
        }

        // Only the encoded certificate bytes are copied, and the certificate loaded from them no
        // longer refers to native memory.
        byte[] encoded = new byte[certContext.cbCertEncoded];
        Marshal.Copy(certContext.pbCertEncoded, encoded, 0, encoded.Length);

        return X509CertificateLoader.LoadCertificate(encoded);
    }

    [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
    private struct WINTRUST_FILE_INFO
    {
        public uint cbStruct;
        [MarshalAs(UnmanagedType.LPWStr)]
        public string pcwszFilePath;
        public IntPtr hFile;
        public IntPtr pgKnownSubject;

        public WINTRUST_FILE_INFO(string filePath)
        {
            cbStruct = (uint)Marshal.SizeOf<WINTRUST_FILE_INFO>();
            pcwszFilePath = filePath;
            hFile = IntPtr.Zero;
            pgKnownSubject = IntPtr.Zero;
        }
    }

    [StructLayout(LayoutKind.Sequential)]
    private struct CERT_CONTEXT
    {
        public uint dwCertEncodingType;
        public IntPtr pbCertEncoded;
        public int cbCertEncoded;
        public IntPtr pCertInfo;
        public IntPtr hCertStore;
    }

    [StructLayout(LayoutKind.Sequential)]
    private struct CRYPT_PROVIDER_CERT
    {
        public uint cbStruct;
        public IntPtr pCert;
        [MarshalAs(UnmanagedType.Bool)]
        public bool fCommercial;
        [MarshalAs(UnmanagedType.Bool)]
        public bool fTrustedRoot;
        [MarshalAs(UnmanagedType.Bool)]
        public bool fSelfSigned;
        [MarshalAs(UnmanagedType.Bool)]
        public bool fTestCert;
        public uint dwRevokedReason;
        public uint dwConfidence;
        public uint dwError;
        public IntPtr pTrustListContext;
        [MarshalAs(UnmanagedType.Bool)]
        public bool fTrustListSignerCert;
        public IntPtr pCtlContext;
        public uint dwCtlError;
        [MarshalAs(UnmanagedType.Bool)]
        public bool fIsCyclic;
        public IntPtr pChainElement;
    }

    [StructLayout(LayoutKind.Sequential)]
    private struct CRYPT_PROVIDER_SGNR
    {
        public uint cbStruct;
        public System.Runtime.InteropServices.ComTypes.FILETIME sftVerifyAsOf;
        public uint csCertChain;
        public IntPtr pasCertChain;
        public uint dwSignerType;
        public uint dwError;
        public uint csCounterSigners;
        public IntPtr pasCounterSigners;
        public IntPtr pChainContext;
    }

    /// <summary>
    /// cbStruct is taken from Marshal.SizeOf of this layout. Adding, removing or retyping a field
    /// changes the size and the offsets the native side sees.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    private struct WINTRUST_DATA
    {
        public uint cbStruct;
        public IntPtr pPolicyCallbackData;
        public IntPtr pSIPClientData;
        public uint dwUIChoice;
        public uint fdwRevocationChecks;
        public uint dwUnionChoice;
        public IntPtr pFile;
        public uint dwStateAction;
        public IntPtr hWVTStateData;
        public IntPtr pwszURLReference;
        public uint dwProvFlags;
        public uint dwUIContext;
        public IntPtr pSignatureSettings;
    }

    [DllImport("wintrust.dll", SetLastError = true, ExactSpelling = true)]
    private static extern uint WinVerifyTrust(IntPtr hwnd, in Guid pgActionID, ref WINTRUST_DATA pWVTData);

    [DllImport("wintrust.dll", ExactSpelling = true)]
    private static extern IntPtr WTHelperProvDataFromStateData(IntPtr hStateData);

    [DllImport("wintrust.dll", ExactSpelling = true)]
    private static extern IntPtr WTHelperGetProvSignerFromChain(
        IntPtr pProvData,
        uint idxSigner,
        [MarshalAs(UnmanagedType.Bool)] bool fCounterSigner,
        uint idxCounterSigner);
}

internal static class TrustedInstallerSignatureValidator
{
    /// <summary>
    /// The comparison strips spaces and ignores case, so the same value written in lowercase or
    /// with spaces still matches.
    /// </summary>
    internal const string TrustedThumbprint = "AC334595043B5E153DA282EB1E2B529532EEE574";

    /// <summary>
    /// Returns Ok only when WinVerifyTrust accepts the file, the signer thumbprint equals the
    /// pinned one and the chain builds. An empty path, a missing file or any other failure gives
    /// Fail with a message.
    /// </summary>
    public static SignatureValidationResult Validate(string filePath)
    {
        if (string.IsNullOrWhiteSpace(filePath))
        {
            return SignatureValidationResult.Fail("Installer file path is empty.");
        }

        if (!File.Exists(filePath))
        {
            return SignatureValidationResult.Fail($"Installer file was not found: {filePath}");
        }

        try
        {
            using X509Certificate2 signerCert = AuthenticodeWinTrust.GetSignerCertificate(filePath);

            // A thumbprint written as "ab cd" normalises to "abcd", which matches "ABCD" under
            // OrdinalIgnoreCase. A null thumbprint becomes empty and fails the comparison.
            string actualThumbprint = NormalizeThumbprint(signerCert.Thumbprint);
            string expectedThumbprint = NormalizeThumbprint(TrustedThumbprint);

            if (!string.Equals(actualThumbprint, expectedThumbprint, StringComparison.OrdinalIgnoreCase))
            {
                return SignatureValidationResult.Fail($"Untrusted installer certificate thumbprint: {signerCert.Thumbprint}");
            }

            using X509Chain chain = new()
            {
                ChainPolicy =
                {
                    RevocationMode = X509RevocationMode.Online,
                    RevocationFlag = X509RevocationFlag.ExcludeRoot,
                    VerificationFlags = X509VerificationFlags.NoFlag,
                    VerificationTime = DateTime.UtcNow,
                    UrlRetrievalTimeout = TimeSpan.FromSeconds(20)
                }
            };

            // No verification flags relax the checks and revocation is checked online for every
            // certificate except the root. An unknown or offline revocation status within the
            // 20-second timeout therefore makes Build return false.
            bool chainIsValid = chain.Build(signerCert);
            if (!chainIsValid)
            {
                // Each chain status becomes "Status: info" and the statuses are joined with " | ",
                // e.g. "NotTimeValid: ... | RevocationStatusUnknown: ...".
                string details = string.Join(" | ", chain.ChainStatus.Select(s => $"{s.Status}: {s.StatusInformation?.Trim()}"));
                return SignatureValidationResult.Fail($"Installer signature chain validation failed. {details}");
            }

            return SignatureValidationResult.Ok();
        }
        catch (CryptographicException ex)
        {
            return SignatureValidationResult.Fail($"Installer signature verification failed: {ex.Message}");
        }
        catch (Exception ex)
        {
            // Other exceptions are also turned into a failed result, including
            // PlatformNotSupportedException when not on Windows, so callers only need to check
            // IsValid.
            return SignatureValidationResult.Fail($"Unexpected signature validation error: {ex.Message}");
        }
    }

    public sealed class SignatureValidationResult
    {
        public bool IsValid { get; init; }

        public string? Error { get; init; }

        public static SignatureValidationResult Ok() => new() { IsValid = true };

        public static SignatureValidationResult Fail(string error) => new() { IsValid = false, Error = error };
    }

    /// <summary>
    /// Null or whitespace becomes empty. Only spaces are removed, and letter case is left for the
    /// comparison to handle.
    /// </summary>
    private static string NormalizeThumbprint(string? thumbprint)
    {
        if (string.IsNullOrWhiteSpace(thumbprint))
        {
            return string.Empty;
        }

        return thumbprint.Replace(" ", string.Empty).Trim();
    }
}
