Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Namespace Alsavan.Configuration.IO
Friend Class CryptDecrypt
    Private _iv() As Byte = {&H41, &H6E, &H44, &H1A, &H45, &HB2, &HC8, &HDB}
    ':   keys must be 24 uppercase or lowercase and numeric letters long (three times 8 keys, where each key should be max 40 bits long).

    Private Function TripleDES_Encrypt(ByVal buffer() As Byte, ByVal key As Byte()) As Byte()
        'the "key" must be an array of 24 bytes.
        '-> TripleDES encrypts blocks of 64 bits, and uses a secret key of 168 bits.
        ':   keys must be 24 uppercase or lowercase and numeric letters long (three times 8 keys, where each key should be max 40 bits long).
        Try
            Dim cspTripleDES As New TripleDESCryptoServiceProvider

            'create a symmetric agile triple DES encryption
            Dim ed As ICryptoTransform = cspTripleDES.CreateEncryptor(key, _iv)

            'create a memory stream to save the encrypted data
            Dim msEncrypt As New MemoryStream

            'create an CryptoStream for execution encrypt the data
            Dim csEncrypt As New CryptoStream(msEncrypt, ed, CryptoStreamMode.Write)

            csEncrypt.Write(buffer, 0, buffer.Length) 'encrypt & write the data to the crypto stream
            csEncrypt.FlushFinalBlock()

            'read all data
            Dim enc_data(CInt(msEncrypt.Length - 1)) As Byte
            msEncrypt.Position = 0
            msEncrypt.Read(enc_data, 0, CInt(msEncrypt.Length))

            csEncrypt.Close()
            Return enc_data
        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function TripleDES_Decrypt(ByVal buffer() As Byte, ByVal key As Byte()) As Byte()
        'the "key" must be an array of 24 bytes.
        '-> TripleDES encrypts blocks of 64 bits, and uses a secret key of 168 bits.
        ':   keys must be 24 uppercase or lowercase and numeric letters long (three times 8 keys, where each key should be max 40 bits long).
        Try
            Dim cspTripleDES As New TripleDESCryptoServiceProvider

            'create a symmetric agile triple DES decryption
            Dim ed As ICryptoTransform = cspTripleDES.CreateDecryptor(key, _iv)

            'create a memory stream to save the decrypted data
            Dim msDecrypt As New MemoryStream

            'create an CryptoStream for execution decrypt the data
            Dim csDecrypt As New CryptoStream(msDecrypt, ed, CryptoStreamMode.Write)

            csDecrypt.Write(buffer, 0, buffer.Length) 'decrypt & write the decrypted data to the crypto stream
            csDecrypt.FlushFinalBlock()

            'read all data
            Dim dec_data(CInt(msDecrypt.Length - 1)) As Byte
            msDecrypt.Position = 0
            msDecrypt.Read(dec_data, 0, CInt(msDecrypt.Length))

            csDecrypt.Close()
            Return dec_data
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function Crypt(ByVal text As String, ByVal key As String) As String
        Dim bits() As Byte
        Dim key_b() As Byte = ConvertKeyToByteArray(key)
        Dim ue As New UTF8Encoding

        bits = ue.GetBytes(text)
        bits = TripleDES_Encrypt(bits, key_b)
        ue = Nothing

        Crypt = System.Convert.ToBase64String(bits)
    End Function

    Public Function Decrypt(ByVal b64text As String, ByVal key As String) As String
        Dim bits() As Byte
        Dim key_b() As Byte = ConvertKeyToByteArray(key)

        bits = System.Convert.FromBase64String(b64text)
        bits = TripleDES_Decrypt(bits, key_b)
        If bits Is Nothing Then Return String.Empty
        Dim ue As New UTF8Encoding
        Decrypt = ue.GetString(bits)
        ue = Nothing
    End Function

    Public Function LoadAndDecrypt(ByVal filename As String, ByVal key As String) As MemoryStream
        If Not File.Exists(filename) Then Return Nothing

        Dim key_b() As Byte = ConvertKeyToByteArray(key)
        CheckIfIsWeakKey(key)


        Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Dim br As New BinaryReader(fs)

        Dim memsrm As New MemoryStream
        Dim memsrw As New BinaryWriter(memsrm)
        Dim length As Long = fs.Length
        While True
            If length >= Int32.MaxValue Then
                memsrw.Write(br.ReadBytes(Int32.MaxValue))
                length -= Int32.MaxValue
            Else
                memsrw.Write(br.ReadBytes(CInt(length)))
                Exit While
            End If
        End While


        br.Close() : br = Nothing
        fs.Close() : fs = Nothing

        Dim bits() As Byte = TripleDES_Decrypt(memsrm.ToArray, key_b)

        memsrw.Close() : memsrw = Nothing
        memsrm.Close() : memsrm = Nothing


        memsrm = New MemoryStream(bits)

        LoadAndDecrypt = memsrm
    End Function

    Public Sub EncryptAndSave(ByVal filename As String, ByVal memsrm As MemoryStream, ByVal key As String)
        Dim key_b() As Byte = ConvertKeyToByteArray(key)
        CheckIfIsWeakKey(key)

        Dim bits() As Byte = TripleDES_Encrypt(memsrm.ToArray, key_b)

        Dim fs As New FileStream(filename, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)

        memsrm = New MemoryStream(bits)

        memsrm.WriteTo(fs)

        fs.Close() : fs = Nothing
    End Sub

    Public Function ConvertKeyToByteArray(ByVal key As String) As Byte()
        Dim tmp() As Byte, ue As New UTF8Encoding
        If Not key Is Nothing Then
            tmp = ue.GetBytes(key & "xxxxxxxxxxxxxxxxxxxxxxxx") : ReDim Preserve tmp(23)
        Else
            Throw New ArgumentNullException("key")
        End If
        ue = Nothing
        Return tmp
    End Function

    Public Function CheckIfIsWeakKey(ByVal key As String) As Boolean
        If TripleDES.IsWeakKey(ConvertKeyToByteArray(key)) Then
            Throw New Exception("密码太过简单！" + Environment.NewLine + "你的密码最短应有15个字符，但不超过24个字符，并确保你的密码中的字符不要太多重复！")
        End If
    End Function
End Class
End Namespace
