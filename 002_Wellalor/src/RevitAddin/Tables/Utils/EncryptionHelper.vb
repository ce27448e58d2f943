' Encrypts and decrypts strings with Rijndael, using the 16-byte MD5 hash of the UTF-8 key text as
' the key. A fresh random IV is stored in front of the ciphertext. EncryptText returns Base64 of
' IV plus ciphertext, and DecryptText splits the first 16 bytes back off as the IV. Text from one
' can therefore only be read by the other with the same key string.
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Class EncryptionHelper
        '	Encrypts the specified text using the specified key
        '	<param name="source">Text to be encrypted</param>
        '	<param name="encryptKey">a key to encrypt</param>
        Public Shared Function EncryptText(source As String, encryptKey As String) As String
            Dim myrij As New RijndaelManaged()
            Dim md5 As New MD5CryptoServiceProvider()
            Dim keyBytes As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(encryptKey))
            md5.Clear()
            myrij.Key = keyBytes
            myrij.GenerateIV()
            ' The IV goes first in the output so decryption can recover it. A new IV is made on
            ' every call, so encrypting the same text twice gives different results.
            Dim encrypted As Byte() = myrij.IV
            Dim ms As New MemoryStream()
            ms.Write(encrypted, 0, encrypted.Length)
            Dim cs As New CryptoStream(ms, myrij.CreateEncryptor(), CryptoStreamMode.Write)
            Dim sourceBytes As Byte() = Encoding.UTF8.GetBytes(source)
            cs.Write(sourceBytes, 0, sourceBytes.Length)
            ' FlushFinalBlock writes the padded last block before the buffer is read. For example,
            ' 5 bytes of text pad to 16, giving 16 + 16 = 32 bytes in total, or 44 Base64
            ' characters.
            cs.FlushFinalBlock()
            Dim encryptBuffer As Byte() = ms.ToArray()
            Dim encryptedText As String = Convert.ToBase64String(encryptBuffer)

            cs.Close()
            myrij.Clear()
            Return encryptedText
        End Function

        '	Decrypts the specified encrypted text using the specified key
        '	<param name="encryptedText">Text to be decrypted</param>
        '	<param name="encryptKey">a key to decrypt</param>
        Public Shared Function DecryptText(encryptedText As String, encryptKey As String) As String
            Dim myrij As New RijndaelManaged()
            ' Matches the 16-byte IV length written by EncryptText.
            Dim iv_len As Integer = &H10
            Dim md5 As New MD5CryptoServiceProvider()
            Dim DecryptKey As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(encryptKey))
            md5.Clear()

            Dim cypherTextBytes As Byte() = Convert.FromBase64String(encryptedText)
            Dim ms As New MemoryStream(cypherTextBytes)
            Dim iv(&HF) As Byte
            ms.Read(iv, 0, iv_len)
            myrij.IV = iv
            myrij.Key = DecryptKey

            Dim cs As New CryptoStream(ms, myrij.CreateDecryptor(), CryptoStreamMode.Read)
            ' The buffer is sized to everything after the IV, which is never smaller than the
            ' plaintext because padding only adds bytes.
            Dim DecryptedBytes(CInt(ms.Length - iv_len) + 1 - 1) As Byte
            ' Only the returned byte count is decoded, so the unused tail of the buffer left by
            ' padding is not turned into text.
            Dim DecryptedByteCount As Integer = cs.Read(DecryptedBytes, 0, DecryptedBytes.Length)
            Dim DecryptedText As String = Encoding.UTF8.GetString(DecryptedBytes, 0, DecryptedByteCount)

            cs.Close()
            myrij.Clear()
            Return DecryptedText
        End Function

    End Class

End Namespace
