' Declares the CryptoAPI entry points used to bind a PIN, the flag and identifier values passed to
' them, and two helpers. The native functions return a Boolean. Callers wrap each one in
' ExecuteOrThrow, which turns False into a Win32Exception built from the thread's last Win32
' error. SetLastError on each declaration keeps that error code readable.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security

Namespace CertificateBinding
Module NativeCrypto
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto, EntryPoint:="CryptAcquireContext", SetLastError:=True)> _
    Public Function CryptAcquireContext(ByRef providerHandle As IntPtr, ByVal containerName As String, ByVal providerName As String, ByVal providerType As Integer, ByVal flags As AcquireContextFlags) As Boolean
    End Function

    <DllImport("advapi32.dll", CharSet:=CharSet.Auto, EntryPoint:="CryptSetProvParam", SetLastError:=True)> _
    Public Function CryptSetProvParam(ByVal providerHandle As IntPtr, ByVal parameter As ProviderParameter, <[In]()> ByVal data() As Byte, ByVal flags As UInteger) As Boolean
    End Function

    <DllImport("CRYPT32.DLL", EntryPoint:="CertSetCertificateContextProperty", SetLastError:=True)> _
    Friend Function CertSetCertificateContextProperty(ByVal certificateContext As IntPtr, ByVal propertyId As CertificateProperty, ByVal flags As UInteger, ByVal data As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Copies characters one at a time into a new SecureString. Empty, Nothing or all-whitespace
    ''' input returns Nothing rather than an empty instance.
    ''' </summary>
    Public Function ToSecureString(ByVal value As String) As SecureString
        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If

        Dim result As New SecureString()

        For Each character As Char In value
            result.AppendChar(character)
        Next

        Return result
    End Function

    Public Sub ExecuteOrThrow(ByVal nativeCall As Func(Of Boolean))
        Dim succeeded As Boolean = nativeCall()
        If Not succeeded Then
            ' The error code is read straight after the call returns, so no later call can
            ' overwrite it.
            Throw New Win32Exception(Marshal.GetLastWin32Error())
        End If
    End Sub

    Friend Enum AcquireContextFlags As Integer
        None = &H0
        ''' <summary>
        ''' Passed to CryptAcquireContext so the provider shows no UI.
        ''' </summary>
        Silent = &H40
    End Enum

    Friend Enum CertificateProperty As Integer
        None = &H0
        KeyProviderHandle = &H1
    End Enum

    Friend Enum ProviderParameter As Integer
        None = &H0
        KeyExchangePin = &H20
    End Enum

End Module
End Namespace
