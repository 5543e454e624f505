Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Data.SqlClient

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security

Imports Microsoft.Win32
Imports System.Security.Cryptography

Imports System.Net.Mail
Imports System.Management
Imports Microsoft.Win32.TaskScheduler

Imports System.Security.Permissions
Imports WINCER_GRD
Imports WINCER_PF
Imports T_CAAT.Encryption

Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Both arguments must be non-null, since Length and Trim are read on them directly. Blank text
    ''' gives an empty string, not ciphertext.
    ''' </summary>
    Public Shared Function EncryptJustMeBoth_Global(ByRef gwinpwd As String, pTextToEncrypt As String) As String
        ' ByRef means the caller's password is shortened too, e.g. 20 characters become the first
        ' 16, even when the text is blank.
        If gwinpwd.Length > 16 Then gwinpwd = gwinpwd.Substring(0, 16)

        ''If the provided string is empty, return an empty string
        If pTextToEncrypt.Trim.Length = 0 Then Return String.Empty

        '1 - Employ Data class of Encryption namespace to retrieve
        '    encryption key as a binary data from the textual key
        Dim key As New Encryption.Data(gwinpwd)
        '2 - Creates a symmetric algorithm object named symmetricEncryption
        Dim symmetricEncryption As New Encryption.Symmetric(Encryption.Symmetric.Provider.Rijndael, True)
        '3 - Define data object to be encrypted as the binary representation
        '    of the string provided
        Dim Data As New Encryption.Data(pTextToEncrypt)
        '4 - Start Encryption operation using Symmetric object finally
        Dim encryptedData As Encryption.Data = symmetricEncryption.Encrypt(Data, key)
        ' The hex form uses two characters per encrypted byte.
        Return encryptedData.ToHex()

    End Function

End Class
