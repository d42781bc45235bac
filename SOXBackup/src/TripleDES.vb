Option Strict On
''' <summary>
''' Converts strings to Triple DES ciphertext and back, using one 24-byte key and 8-byte IV held in
''' fields that both methods pass to the provider. Encrypt encodes text as UTF-8, pushes it through
''' an encrypting CryptoStream into a MemoryStream and copies the result out; Decrypt runs the same
''' pipeline with a decryptor and decodes as UTF-8.
''' </summary>
Public Class TripleDES
    ReadOnly _key As Byte() = New Byte() {&H1, &H2, &H3, &H4, &H5, &H6, &H7, &H8, &H9, &HA, &HB, &HC, &HD, &HE, &HF, &H10, &H11, &H12, &H13, &H14, &H15, &H16, &H17, &H18}
    ReadOnly _iv As Byte() = New Byte() {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    Public Function Encrypt(plainText As String) As Byte()
        Dim plainBytes As Byte() = (New System.Text.UTF8Encoding()).GetBytes(plainText)

        Dim cspProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider
        Dim objTransform As System.Security.Cryptography.ICryptoTransform = cspProvider.CreateEncryptor(Me._key, Me._iv)

        Dim objStream As New System.IO.MemoryStream
        Dim objCSStream As New System.Security.Cryptography.CryptoStream(objStream, objTransform, System.Security.Cryptography.CryptoStreamMode.Write)
        objCSStream.Write(plainBytes, 0, plainBytes.Length)
        ' FlushFinalBlock writes the padded last block; with the default PKCS7 padding, 5
        ' plaintext bytes yield 8 ciphertext bytes and 8 yield 16.
        objCSStream.FlushFinalBlock()

        ' Writing left the position at the end, so rewind before reading.
        objStream.Position = 0
        Dim cipherText As Byte() = New Byte(CInt(objStream.Length) - 1) {}

        objStream.Read(cipherText, 0, CInt(objStream.Length))
        objCSStream.Close()
        Return cipherText
    End Function

    Public Function Decrypt(inputInBytes As Byte()) As String
        Try
            Dim cspProvider As New System.Security.Cryptography.TripleDESCryptoServiceProvider
            Dim objTransform As System.Security.Cryptography.ICryptoTransform = cspProvider.CreateDecryptor(Me._key, Me._iv)

            Dim objStream As New System.IO.MemoryStream
            Dim objCSStream As New System.Security.Cryptography.CryptoStream(objStream, objTransform, System.Security.Cryptography.CryptoStreamMode.Write)
            objCSStream.Write(inputInBytes, 0, inputInBytes.Length)
            ' Input whose length is not a multiple of 8, or whose padding is invalid, throws here
            ' and ends in the Catch.
            objCSStream.FlushFinalBlock()

            objStream.Position = 0

            Dim plainBytes As Byte() = New Byte(CInt(objStream.Length) - 1) {}

            objStream.Read(plainBytes, 0, CInt(objStream.Length))
            objCSStream.Close()
            Return (New System.Text.UTF8Encoding()).GetString(plainBytes)
        Catch ex As Exception
            ' Return Nothing if decryption fails.
            Return Nothing
        End Try
    End Function

End Class
