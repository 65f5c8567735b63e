Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Public Class TripleDES

    ' Note: You can easily generate random Key and IV values using the
    ' GenerateKey() and GenerateIV() functions in the TripleDES Crypto Service
    ' Provider... you will just need to copy out the values that they generate
    ' since you are only generating them once and then hard-coding them into
    ' the program.
    ' Placeholder values; replace with the application's own key and IV.
    Private key() As Byte = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24}
    Private iv() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}

    ' This function takes the input string "plainText", encrypts it, and then
    ' returns the encrypted version as a string.
    Public Function Encrypt(ByVal plainText As String) As String
        ' First we must create an encryptor
        Dim inputBuf() As Byte = System.Text.Encoding.Default.GetBytes(plainText)

        Dim provider As New TripleDESCryptoServiceProvider
        Dim ct As ICryptoTransform = provider.CreateEncryptor(key, iv)
        Dim ms As New MemoryStream()
        Dim encStream As New CryptoStream(ms, ct, CryptoStreamMode.Write)

        ' Pass the data to the stream, causing it to become encrypted
        encStream.Write(inputBuf, 0, inputBuf.Length)
        encStream.FlushFinalBlock()

        ' Now copy the information out from the memory buffer
        ms.Position = 0
        Dim result(CInt(ms.Length - 1)) As Byte
        ms.Read(result, 0, CInt(ms.Length))

        ' Close out the streams
        encStream.Close()

        ' And return the encrypted data...
        ' Code page 1252 turns each of the 256 byte values into a character and back unchanged,
        ' which the system's default code page need not do.
        Return System.Text.Encoding.GetEncoding(1252).GetString(result)
    End Function

    ' This function takes the string input "inputInstr" and assumes it is an
    ' encrypted stream of bytes. It then decrypts that input and returns the
    ' original text.
    Public Function Decrypt(ByVal inputInstr As String, Optional ByRef beta As Boolean = False) As String
        ' First we must create a decryptor
        Dim inputBuf() As Byte = System.Text.Encoding.GetEncoding(1252).GetBytes(inputInstr)

        Dim provider As New TripleDESCryptoServiceProvider
        Dim ct As ICryptoTransform = provider.CreateDecryptor(key, iv)
        Dim ms As New MemoryStream()
        Dim encStream As New CryptoStream(ms, ct, CryptoStreamMode.Write)

        ' Write the data to the stream, causing it to become decrypted
        encStream.Write(inputBuf, 0, inputBuf.Length)
        encStream.FlushFinalBlock()

        ' Now copy the information out from the memory buffer
        ms.Position = 0
        Dim result(CInt(ms.Length - 1)) As Byte
        ms.Read(result, 0, CInt(ms.Length))

        ' Close out the streams
        encStream.Close()

        ' And return the original plain-text data...
        Return System.Text.Encoding.Default.GetString(result)
    End Function

End Class
