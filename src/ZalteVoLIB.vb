Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Every member is Shared and the constructor is private, so callers use ZalteVoLIB.Encrypt and
''' ZalteVoLIB.Decrypt without creating an instance.
''' </summary>
Public Class ZalteVoLIB
    Private Sub New()
    End Sub

#Region "Crypto API Calls"
    ''' <summary>
    ''' Holds the platform-invoke declarations and algorithm constants; both library names point to
    ''' the same DLL, so the crypto and error calls resolve from one module.
    ''' </summary>
    Private Class WinApi
        Public Sub New()
        End Sub

        Private Const ALG_CLASS_HASH As Integer = 32768
        Private Const ALG_TYPE_ANY As Integer = 0
        Private Const ALG_CLASS_DATA_ENCRYPT As Integer = 24576
        Private Const ALG_TYPE_STREAM As Integer = 2048
        Private Const ALG_TYPE_BLOCK As Integer = 1536

        ''' <summary>
        ''' DES and RC4 share the sub-identifier 1 and are told apart only by the type bits (block
        ''' versus stream) that are ORed in below.
        ''' </summary>
        Private Const ALG_SID_DES As Integer = 1
        Private Const ALG_SID_RC4 As Integer = 1
        Private Const ALG_SID_RC2 As Integer = 2
        Private Const ALG_SID_MD5 As Integer = 3

        Public Const MS_DEF_PROV As String = "Microsoft Base Cryptographic Provider v1.0"
        Public Const PROV_RSA_FULL As Integer = 1
        Public Const CRYPT_VERIFYCONTEXT As Integer = &HF0000000
        Public Const CRYPT_EXPORTABLE As Integer = 1
        Private Const CryptDll As String = "coredll.dll"
        Private Const KernelDll As String = "coredll.dll"
        Public Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000

        <DllImport(CryptDll, EntryPoint:="CryptAcquireContext")> _
        Public Shared Function CryptAcquireContext(ByRef phProv As IntPtr, ByVal pszContainer As String, ByVal pszProvider As String, ByVal dwProvType As Integer, ByVal dwFlags As Integer) As Boolean
        End Function
        <DllImport(CryptDll, EntryPoint:="CryptReleaseContext")> _
        Public Shared Function CryptReleaseContext(ByVal hProv As IntPtr, ByVal dwFlags As Integer) As Boolean
        End Function
        <DllImport(CryptDll, EntryPoint:="CryptDeriveKey")> _
        Public Shared Function CryptDeriveKey(ByVal hProv As IntPtr, ByVal Algid As Integer, ByVal hBaseData As IntPtr, ByVal dwFlags As Integer, ByRef phKey As IntPtr) As Boolean
        End Function
        <DllImport(CryptDll, EntryPoint:="CryptCreateHash")> _
        Public Shared Function CryptCreateHash(ByVal hProv As IntPtr, ByVal Algid As Integer, ByVal hKey As IntPtr, ByVal dwFlags As Integer, ByRef phHash As IntPtr) As Boolean
        End Function
        <DllImport(CryptDll, EntryPoint:="CryptHashData")> _
        Public Shared Function CryptHashData(ByVal hHash As IntPtr, ByVal pbData As Byte(), ByVal dwDataLen As Integer, ByVal dwFlags As Integer) As Boolean
        End Function
        <DllImport(CryptDll, EntryPoint:="CryptEncrypt")> _
        Public Shared Function CryptEncrypt(ByVal hKey As IntPtr, ByVal hHash As IntPtr, ByVal Final As Boolean, ByVal dwFlags As Integer, ByVal pbData As Byte(), ByRef pdwDataLen As Integer, ByVal dwBufLen As Integer) As Boolean
        End Function
        <DllImport(CryptDll, EntryPoint:="CryptDecrypt")> _
        Public Shared Function CryptDecrypt(ByVal hKey As IntPtr, ByVal hHash As IntPtr, ByVal Final As Boolean, ByVal dwFlags As Integer, ByVal pbData As Byte(), ByRef pdwDataLen As Integer) As Boolean
        End Function
        <DllImport(CryptDll, EntryPoint:="CryptDestroyHash")> _
        Public Shared Function CryptDestroyHash(ByVal hHash As IntPtr) As Boolean
        End Function
        <DllImport(CryptDll, EntryPoint:="CryptDestroyKey")> _
        Public Shared Function CryptDestroyKey(ByVal hKey As IntPtr) As Boolean
        End Function

        <DllImport(KernelDll, EntryPoint:="GetLastError")> _
        Public Shared Function GetLastError() As Integer
        End Function
        <DllImport(KernelDll, EntryPoint:="FormatMessage")> _
        Public Shared Function FormatMessage(ByVal dwFlags As Integer, ByVal lpSource As String, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As StringBuilder, _
        ByVal nSize As Integer, ByVal Arguments() As String) As Integer
        End Function

        ''' <summary>
        ''' Identifiers are built by OR-ing class, type and sub-identifier, e.g. MD5 = 32768 Or 0 Or
        ''' 3 = 32771 (0x8003) and RC2 = 24576 Or 1536 Or 2 = 26114 (0x6602).
        ''' </summary>
        Public Shared ReadOnly CALG_MD5 As Integer = (ALG_CLASS_HASH Or ALG_TYPE_ANY Or ALG_SID_MD5)
        Public Shared ReadOnly CALG_DES As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_BLOCK Or ALG_SID_DES)
        Public Shared ReadOnly CALG_RC2 As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_BLOCK Or ALG_SID_RC2)
        Public Shared ReadOnly CALG_RC4 As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_STREAM Or ALG_SID_RC4)
    End Class
#End Region

#Region "Encrypt"
    ''' <summary>
    ''' The same passphrase given to Decrypt reverses this; the key handle and the provider live
    ''' only for this one call.
    ''' </summary>
    Public Shared Function Encrypt(ByVal passphrase As String, ByVal data As Byte()) As Byte()
        Dim encrypted As Byte() = Nothing
        Dim hCryptProv As IntPtr = IntPtr.Zero
        Dim hKey As IntPtr = IntPtr.Zero
        Dim bufferLen As Integer
        Dim sourceLen As Integer
        Try
            ' A verify context needs no stored key container, since the key is derived fresh from
            ' the passphrase each time.
            If Not WinApi.CryptAcquireContext(hCryptProv, Nothing, WinApi.MS_DEF_PROV, WinApi.PROV_RSA_FULL, WinApi.CRYPT_VERIFYCONTEXT) Then
                Failed("CryptAcquireContext")
            End If
            ' If key derivation throws, hKey stays zero and the Finally block only releases the
            ' provider.
            hKey = GetCryptoKey(hCryptProv, passphrase)
            sourceLen = data.Length
            bufferLen = data.Length
            ' Sizing pass: with a null buffer, bufferLen goes in as the plaintext length and comes
            ' back as the space the final padded block needs; e.g. 10 bytes for an 8-byte block
            ' cipher returns 16.
            If Not WinApi.CryptEncrypt(hKey, IntPtr.Zero, True, 0, Nothing, bufferLen, sourceLen) Then
                Failed("CryptEncrypt")
            End If
            ' The buffer must be large enough for the padded ciphertext, because the plaintext is
            ' copied into it and encrypted in place.
            encrypted = New Byte(bufferLen - 1) {}
            Buffer.BlockCopy(data, 0, encrypted, 0, data.Length)

            ' pdwDataLen now carries the real plaintext length and dwBufLen the full buffer
            ' capacity, which is the reverse of the first call's argument order.
            sourceLen = data.Length
            bufferLen = encrypted.Length

            If Not WinApi.CryptEncrypt(hKey, IntPtr.Zero, True, 0, encrypted, sourceLen, bufferLen) Then
                Failed("CryptEncrypt")
            End If
        Finally
            If Not hKey.Equals(IntPtr.Zero) Then
                ' The key has to be destroyed before the provider is released.
                WinApi.CryptDestroyKey(hKey)
            End If
            If Not hCryptProv.Equals(IntPtr.Zero) Then
                WinApi.CryptReleaseContext(hCryptProv, 0)
            End If
        End Try
        Return encrypted
    End Function
#End Region

#Region "Decrypt"
    ''' <summary>
    ''' Reverses Encrypt given the same passphrase; a wrong passphrase or damaged input normally
    ''' makes CryptDecrypt fail, which Failed turns into an exception.
    ''' </summary>
    Public Shared Function Decrypt(ByVal passphrase As String, ByVal data As Byte()) As Byte()
        Dim decrypted As Byte() = Nothing
        ' CryptDecrypt overwrites its buffer, so a copy keeps the caller's ciphertext intact.
        Dim workingData As Byte() = CType(data.Clone(), Byte())
        Dim hCryptProv As IntPtr = IntPtr.Zero
        Dim hKey As IntPtr = IntPtr.Zero
        ' Passed by reference: it goes in as the ciphertext length and comes out as the plaintext
        ' length once the padding is removed.
        Dim bufferLen As Integer = workingData.Length
        Try
            If Not WinApi.CryptAcquireContext(hCryptProv, Nothing, WinApi.MS_DEF_PROV, WinApi.PROV_RSA_FULL, WinApi.CRYPT_VERIFYCONTEXT) Then
                Failed("CryptAcquireContext")
            End If
            hKey = GetCryptoKey(hCryptProv, passphrase)

            'decrypt all at once
            If Not WinApi.CryptDecrypt(hKey, IntPtr.Zero, True, 0, workingData, bufferLen) Then
                Failed("CryptDecrypt")
            End If
            ' Only the first bufferLen bytes are plaintext; e.g. 16 bytes of ciphertext that
            ' decrypt to 10 bytes are trimmed to a 10-byte result.
            decrypted = New Byte(bufferLen - 1) {}
            Buffer.BlockCopy(workingData, 0, decrypted, 0, bufferLen)
        Finally
            If Not hKey.Equals(IntPtr.Zero) Then
                ' The key has to be destroyed before the provider is released.
                WinApi.CryptDestroyKey(hKey)
            End If
            If Not hCryptProv.Equals(IntPtr.Zero) Then
                WinApi.CryptReleaseContext(hCryptProv, 0)
            End If
        End Try
        Return decrypted
    End Function
#End Region

#Region "GetCryptoKey"
    ''' <summary>
    ''' Hashes the passphrase with MD5 and derives an exportable RC2 key from the hash; the returned
    ''' key handle belongs to the caller, who must destroy it before releasing hProv.
    ''' </summary>
    Private Shared Function GetCryptoKey(ByVal hProv As IntPtr, ByVal passphrase As String) As IntPtr
        Dim hHash As IntPtr = IntPtr.Zero
        Dim key As IntPtr = IntPtr.Zero
        Try
            If Not WinApi.CryptCreateHash(hProv, WinApi.CALG_MD5, IntPtr.Zero, 0, hHash) Then
                Failed("CryptCreateHash")
            End If
            ' ASCII encoding turns any non-ASCII character into '?', so passphrases that differ
            ' only in such characters derive the same key.
            Dim data As Byte() = Encoding.ASCII.GetBytes(passphrase)
            If Not WinApi.CryptHashData(hHash, data, data.Length, 0) Then
                Failed("CryptHashData")
            End If
            If Not WinApi.CryptDeriveKey(hProv, WinApi.CALG_RC2, hHash, WinApi.CRYPT_EXPORTABLE, key) Then
                Failed("CryptDeriveKey")
            End If
        Finally
            ' The hash is needed only to derive the key, so it is destroyed here whether or not
            ' derivation succeeded.
            If Not hHash.Equals(IntPtr.Zero) Then
                WinApi.CryptDestroyHash(hHash)
            End If
        End Try
        Return key
    End Function
#End Region

#Region "Failed"
    ''' <summary>
    ''' Always throws, so callers never continue after a failed API call, and the Finally blocks
    ''' above still free any handles.
    ''' </summary>
    Private Shared Sub Failed(ByVal command As String)
        ' Read first, before any other call can overwrite the thread's last error code.
        Dim errCode As Integer = WinApi.GetLastError()
        Dim msg As New StringBuilder(500)
        Try
            ' The message is limited to the builder's 500-character capacity; the Catch handles a
            ' failed call into the library, not a zero return.
            WinApi.FormatMessage(WinApi.FORMAT_MESSAGE_FROM_SYSTEM, Nothing, errCode, 0, msg, msg.Capacity, Nothing)
        Catch
            msg.Append("N/A.")
        End Try
        ' The error code is shown in lowercase hex, e.g. 0x57.
        Throw New SystemException(String.Format("{0} failed." & vbCrLf & "Last error - 0x{1:x}." & vbCrLf & "Error message - {2}", command, errCode, msg.ToString()))
    End Sub
#End Region
End Class
