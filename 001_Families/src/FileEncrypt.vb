Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

Class FileEncrypt

    ''' <summary>
    ''' Encodes Value as UTF-8, encrypts it with TripleDES in its default CBC mode with PKCS7
    ''' padding, and returns Base64. A 5-byte input such as "hello" pads to 8 bytes and gives 12
    ''' Base64 characters, and an empty string still gives one 8-byte block.
    ''' </summary>
    Public Shared Function EncryptString(ByVal Value As String) As String
        Dim Des As SymmetricAlgorithm
        Des = New TripleDESCryptoServiceProvider

        ' Replace with the application's key
        Dim Key() As Byte = {&H1, &H2, &H3, &H4, _
                             &H5, &H6, &H7, &H8, _
                             &H9, &HA, &HB, &HC, _
                             &HD, &HE, &HF, &H10, _
                             &H11, &H12, &H13, &H14, _
                             &H15, &H16, &H17, &H18}
        ' Reversed in place before use, so the key actually used is this list backwards, and
        ' DecryptString must reverse its copy the same way. The key is 24 bytes and the IV is 8
        ' bytes, which is one TripleDES block.
        Array.Reverse(Key)
        Des.Key = Key

        Dim IV() As Byte = {&HB5, &H19, &HEB, &H2C, _
                            &H14, &H4D, &H6F, &H64}
        Array.Reverse(IV)
        Des.IV = IV

        Dim desencrypt As ICryptoTransform
        desencrypt = Des.CreateEncryptor(Des.Key, Des.IV)

        Dim byteIn() As Byte
        byteIn = Encoding.UTF8.GetBytes(Value)

        Dim ms As New MemoryStream

        Dim cs As New CryptoStream(ms, desencrypt, CryptoStreamMode.Write)
        cs.Write(byteIn, 0, byteIn.Length)
        ' FlushFinalBlock writes the padded last block; without it that block would be missing
        ' from ms.
        cs.FlushFinalBlock()
        cs.Close()

        ' ToArray still works after Close has also closed ms.
        Dim bufferStr As String = Convert.ToBase64String(ms.ToArray())
        Return bufferStr
    End Function


    ''' <summary>
    ''' Undoes EncryptString by Base64-decoding, decrypting and reading UTF-8, so both methods must
    ''' keep identical key and IV bytes and the same reversal.
    ''' </summary>
    Public Shared Function DecryptString(ByVal Value As String) As String
        Try
            Dim DeDes As SymmetricAlgorithm
            DeDes = New TripleDESCryptoServiceProvider

            ' Replace with the application's key
            Dim DeKey() As Byte = {&H1, &H2, &H3, &H4, _
                                   &H5, &H6, &H7, &H8, _
                                   &H9, &HA, &HB, &HC, _
                                   &HD, &HE, &HF, &H10, _
                                   &H11, &H12, &H13, &H14, _
                                   &H15, &H16, &H17, &H18}
            Array.Reverse(DeKey)
            DeDes.Key = DeKey

            Dim DeIV() As Byte = {&HB5, &H19, &HEB, &H2C, _
                                  &H14, &H4D, &H6F, &H64}
            Array.Reverse(DeIV)
            DeDes.IV = DeIV
            Dim DesDecrypt As ICryptoTransform
            DesDecrypt = DeDes.CreateDecryptor(DeDes.Key, DeDes.IV)

            Dim byteIn() As Byte
            byteIn = Convert.FromBase64String(Value)

            Dim msDe As New MemoryStream
            Dim csDe As New CryptoStream(msDe, DesDecrypt, CryptoStreamMode.Write)
            csDe.Write(byteIn, 0, byteIn.Length)
            csDe.FlushFinalBlock()
            csDe.Close()

            Dim bufferstr As String = Encoding.UTF8.GetString(msDe.ToArray())
            Return bufferstr
        Catch
            ' Bad Base64 or bad padding lands here, and the caller gets a string instead of an
            ' exception: the OLE Automation date of fifteen days before today.
            Dim dd As Date
            dd = DateAdd(DateInterval.Day, -15, Today)
            Return dd.ToOADate.ToString
        End Try
    End Function
End Class
