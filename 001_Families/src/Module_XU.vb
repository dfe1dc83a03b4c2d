Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypt and Decrypt build the key and IV from the same literals with the same in-place reversal,
''' so text from Encrypt goes back through Decrypt unchanged; change both methods together or old
''' ciphertext stops decrypting.
''' </summary>
Class TripleDesStringCipher

    Public Shared Function Encrypt(ByVal plainText As String) As String
        Dim key() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, _
                            &H9, &HA, &HB, &HC, &HD, &HE, &HF, &H10, _
                            &H11, &H12, &H13, &H14, &H15, &H16, &H17, &H18}

        Array.Reverse(key)

        ' The IV has 8 bytes, which is the TripleDES block size.
        Dim iv() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}
        Array.Reverse(iv)

        Dim des As SymmetricAlgorithm = New TripleDESCryptoServiceProvider
        des.Key = key
        des.IV = iv

        Dim encryptor As ICryptoTransform = des.CreateEncryptor(des.Key, des.IV)

        ' The text is encoded as UTF-8, and Decrypt decodes with UTF-8, so non-ASCII characters
        ' survive the round trip.
        Dim bytes() As Byte = Encoding.UTF8.GetBytes(plainText)

        Dim reader As New IO.MemoryStream
        Dim encStream As New CryptoStream(reader, encryptor, CryptoStreamMode.Write)

        encStream.Write(bytes, 0, bytes.Length)
        ' FlushFinalBlock pads and writes the last block; without it the tail of the ciphertext
        ' would be lost. MemoryStream.ToArray still works after Close.
        encStream.FlushFinalBlock()
        encStream.Close()

        ' With the default padding, a 5-byte input becomes one 8-byte block and 12 Base64
        ' characters, and an 8-byte input becomes 16 bytes and 24 characters.
        Return Convert.ToBase64String(reader.ToArray)

    End Function

    Public Shared Function Decrypt(ByVal cipherText As String) As String
        Try
            Dim des As SymmetricAlgorithm = New TripleDESCryptoServiceProvider

            Dim key() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, _
                                &H9, &HA, &HB, &HC, &HD, &HE, &HF, &H10, _
                                &H11, &H12, &H13, &H14, &H15, &H16, &H17, &H18}

            Array.Reverse(key)
            des.Key = key

            Dim iv() As Byte = {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8}
            Array.Reverse(iv)
            des.IV = iv

            Dim Decryptor As ICryptoTransform = des.CreateDecryptor(des.Key, des.IV)

            ' Text that is not valid Base64 throws here and ends up in the Catch block.
            Dim bytes() As Byte = Convert.FromBase64String(cipherText)

            Dim reader As New IO.MemoryStream
            Dim decStream As New CryptoStream(reader, Decryptor, CryptoStreamMode.Write)

            decStream.Write(bytes, 0, bytes.Length)
            ' This step checks and strips the padding, so a wrong key or damaged data usually
            ' throws here.
            decStream.FlushFinalBlock()
            decStream.Close()

            Dim tmp As String = Encoding.UTF8.GetString(reader.ToArray)
            Return tmp
        Catch ex As Exception
            ' On any failure the result is the OLE Automation number for today minus 15 days,
            ' formatted in the current culture, so callers get a numeric string rather than an
            ' exception.
            Dim d As Date = DateAdd(DateInterval.Day, -15, Today)
            Dim dbl As Double = d.ToOADate
            Return dbl.ToString
        End Try
    End Function

End Class

''' <summary>
''' Orders AppState.ListItem objects by Name; both arguments must be ListItem, or CType throws
''' InvalidCastException.
''' </summary>
Friend Class ItemNameComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim item As AppState.ListItem = CType(x, AppState.ListItem)
        Dim firstName As String = item.Name
        item = CType(y, AppState.ListItem)
        Dim secondName As String = item.Name
        ' String.CompareTo compares with the current culture, and a Name of Nothing on x throws
        ' NullReferenceException.
        Return firstName.CompareTo(secondName)
    End Function

End Class

''' <summary>
''' Compares a ListItem (x) with a plain String (y) using the same Name ordering as
''' ItemNameComparer, so the arguments cannot be swapped.
''' </summary>
Friend Class ItemNameToStringComparer
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim item As AppState.ListItem = CType(x, AppState.ListItem)
        Dim firstName As String = item.Name
        Dim secondName As String = CStr(y)
        Return firstName.CompareTo(secondName)
    End Function

End Class
