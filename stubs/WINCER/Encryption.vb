' Stand-in for the outside "Encryption" library (Encryption.Data / Encryption.Symmetric) that the
' add-in encrypts its registry values with: Rijndael (AES block) encryption of text under a text
' key, given back as hex. Only the members the add-in calls. There is deliberately no working
' decryption: Symmetric.Decrypt always throws.
Imports System.Security.Cryptography
Imports System.Text

Namespace Encryption

    ''' <summary>Bytes, made from text (UTF-8) or hex, read back as text or hex.</summary>
    Public Class Data
        Public Property Bytes As Byte() = New Byte() {}

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Bytes = Encoding.UTF8.GetBytes(If(text, ""))
        End Sub

        Public Sub New(b As Byte())
            Bytes = b
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return Encoding.UTF8.GetString(Bytes)
            End Get
        End Property

        Public Property Hex As String
            Get
                Return ToHex()
            End Get
            Set(value As String)
                Dim b(value.Length \ 2 - 1) As Byte
                For i As Integer = 0 To b.Length - 1
                    b(i) = Convert.ToByte(value.Substring(i * 2, 2), 16)
                Next
                Bytes = b
            End Set
        End Property

        Public Function ToHex() As String
            Dim sb As New StringBuilder(Bytes.Length * 2)
            For Each x As Byte In Bytes
                sb.Append(x.ToString("X2"))
            Next
            Return sb.ToString()
        End Function
    End Class

    Public Class Symmetric
        Public Enum Provider
            Rijndael
        End Enum

        Private ReadOnly useDefaultIV As Boolean

        Public Sub New(p As Provider, useDefaultInitializationVector As Boolean)
            useDefaultIV = useDefaultInitializationVector
        End Sub

        ''' <summary>Encrypts with a 128-bit key: the key's bytes cut or zero-padded to 16.</summary>
        Public Function Encrypt(d As Data, key As Data) As Data
            Using alg As New RijndaelManaged()
                Dim k(15) As Byte
                Array.Copy(key.Bytes, k, Math.Min(16, key.Bytes.Length))
                alg.Key = k
                If useDefaultIV Then alg.IV = New Byte(15) {} Else alg.GenerateIV()
                Using enc = alg.CreateEncryptor()
                    Return New Data(enc.TransformFinalBlock(d.Bytes, 0, d.Bytes.Length))
                End Using
            End Using
        End Function

        Public Function Decrypt(d As Data, key As Data) As Data
            Throw New CryptographicException("Decryption is not available.")
        End Function
    End Class

End Namespace
