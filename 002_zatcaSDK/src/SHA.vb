' Turns a string into its SHA-256 or SHA-512 digest, hashing its UTF-8 bytes and returning
' uppercase hexadecimal text, two characters per byte.
Imports System.Security.Cryptography
Imports System.Text

Public Class SHA
    Function GenerateSHA256String(inputString) As String
        Dim hasher As SHA256 = SHA256.Create()
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(inputString)
        Dim hash As Byte() = hasher.ComputeHash(bytes)
        Dim builder As New StringBuilder()
        For i As Integer = 0 To hash.Length - 1
            ' X2 pads each byte to two uppercase digits, so byte 10 gives 0A and the 32-byte
            ' digest gives 64 characters.
            builder.Append(hash(i).ToString("X2"))
        Next
        Return builder.ToString()
    End Function
    Function GenerateSHA512String(inputString) As String
        Dim hasher As SHA512 = SHA512.Create()
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(inputString)
        Dim hash As Byte() = hasher.ComputeHash(bytes)
        Dim builder As New StringBuilder()
        For i As Integer = 0 To hash.Length - 1
            builder.Append(hash(i).ToString("X2"))
        Next
        Return builder.ToString()
    End Function
End Class
