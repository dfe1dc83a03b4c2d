Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Public Class StringDecryptor

    ''' <summary>
    ''' Decodes the Base64 input, Triple DES-decrypts it with the reversed key and IV, and returns
    ''' UTF-8 text; any failure returns a date value instead.
    ''' </summary>
    Public Shared Function Decrypt(ByVal strToDecrypt As String) As String
        Dim byKey() As Byte
        Dim IV() As Byte
        Dim plainText As String
        Try
            Dim des As SymmetricAlgorithm = New TripleDESCryptoServiceProvider
            'Placeholder key
            byKey = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, &H9, &HA, &HB, &HC, &HD, &HE, &HF, &H10, &H11, &H12, &H13, &H14, &H15, &H16, &H17, &H18}
            ' Reversed in place, so the key used runs opposite to the listed order; the IV is
            ' treated the same way.
            Array.Reverse(byKey)
            des.Key = byKey
            IV = {&HB5, &H19, &HEB, &H2C, &H14, &H4D, &H6F, &H64}
            Array.Reverse(IV)
            des.IV = IV

            Dim ict As ICryptoTransform = des.CreateDecryptor(des.Key, des.IV)
            Dim inputByteArray() As Byte = Convert.FromBase64String(strToDecrypt)
            Dim ms As MemoryStream = New MemoryStream
            'Decrypt the data
            'cs represents the decrypted data stream
            Dim cs As CryptoStream = New CryptoStream(ms, ict, CryptoStreamMode.Write)
            cs.Write(inputByteArray, 0, inputByteArray.Length)
            ' Processes the final padded block; without it the last bytes never reach the memory
            ' stream.
            cs.FlushFinalBlock()
            cs.Close()
            plainText = Encoding.UTF8.GetString(ms.ToArray)

        Catch
            ' Any exception, such as invalid Base64 or bad padding, yields the OLE Automation
            ' number for 15 days before today.
            plainText = DateAdd(DateInterval.Day, -15, Today).ToOADate.ToString
        End Try
        'Return the decrypted data as a string
        Return plainText

    End Function

End Class
