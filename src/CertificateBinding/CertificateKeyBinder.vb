' Binds a PIN to a certificate's RSA private key. On Windows it opens the key's CryptoAPI
' container, sets the PIN on that provider, then stores the provider handle in the certificate
' context. Each native step goes through NativeCrypto.ExecuteOrThrow, so the first failing step
' raises a Win32Exception and the steps after it do not run.
Namespace CertificateBinding
Module CertificateKeyBinder
    Public Sub BindPinToCertificate(ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate2, ByVal pin As String)
        If certificate Is Nothing Then
            Throw New ArgumentNullException("certificate")
        End If
        ' CType throws InvalidCastException when the key is of another type.
        Dim rsaProvider As System.Security.Cryptography.RSACryptoServiceProvider = CType(certificate.PrivateKey, System.Security.Cryptography.RSACryptoServiceProvider)
        ' The PIN is bound through CryptoAPI, which exists only on Windows.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Dim providerHandle As IntPtr = IntPtr.Zero
            ' ASCII encoding turns characters outside its range into '?'.
            Dim pinBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(pin)
            ' Silent stops the provider from showing UI. providerHandle is filled through the
            ' lambda's ByRef capture and is then used by the next two calls.
            NativeCrypto.ExecuteOrThrow(Function() NativeCrypto.CryptAcquireContext(providerHandle, rsaProvider.CspKeyContainerInfo.KeyContainerName, rsaProvider.CspKeyContainerInfo.ProviderName, rsaProvider.CspKeyContainerInfo.ProviderType, NativeCrypto.AcquireContextFlags.Silent))
            NativeCrypto.ExecuteOrThrow(Function() NativeCrypto.CryptSetProvParam(providerHandle, NativeCrypto.ProviderParameter.KeyExchangePin, pinBytes, 0UI))
            ' Runs last because it needs the handle that was acquired and given the PIN above.
            NativeCrypto.ExecuteOrThrow(Function() NativeCrypto.CertSetCertificateContextProperty(certificate.Handle, NativeCrypto.CertificateProperty.KeyProviderHandle, 0UI, providerHandle))
        End If
    End Sub
End Module
End Namespace
