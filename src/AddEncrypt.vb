Imports System.Security.Cryptography
Imports System.IO


Public Class AddEncrypt

    'use of cryptographic service provider found at
    'Microsoft support site http://support.microsoft.com/?kbid=307010

    Dim objSW As StreamWriter
    Dim objSR As StreamReader
    ''' <summary>
    ''' Set by DecryptFile and closed in its Finally block, so this stream and objSW are state
    ''' shared by every DecryptFile call on the same instance.
    ''' </summary>
    Dim objFileStream As FileStream

    ''' <summary>
    ''' Creates a random 8-byte DES key and clears the top bit of each byte so every byte is below
    ''' 128 and survives ASCII encoding; for example &amp;HC5 And &amp;H7F gives &amp;H45. The
    ''' returned 8-character string then turns back into the same 8 bytes when EncryptFile or
    ''' DecryptFile calls ASCII.GetBytes on it.
    ''' </summary>
    Public Function GenerateKey() As String
        Dim objDESProvider As DESCryptoServiceProvider
        objDESProvider = CType(DESCryptoServiceProvider.Create(), DESCryptoServiceProvider)
        Return System.Text.Encoding.ASCII.GetString(Array.ConvertAll(objDESProvider.Key, Function(b) CByte(b And &H7F)))
    End Function


    Public Sub EncryptFile(ByVal sInputFilename As String, _
          ByVal sOutputFilename As String, _
             ByVal sKey As String)

        Dim objDESProvider As New _
            DESCryptoServiceProvider()

        ' The ASCII bytes of sKey serve as both key and IV, so sKey must produce exactly 8 bytes,
        ' the DES size for each. Other lengths make these setters throw.
        objDESProvider.Key = System.Text.Encoding.ASCII.GetBytes(sKey)
        objDESProvider.IV = System.Text.Encoding.ASCII.GetBytes(sKey)

        Dim objFileStreamI As FileStream = New _
            FileStream(sInputFilename, FileMode.Open, _
               FileAccess.Read)

        Dim objFileStreamO As FileStream = New _
            FileStream(sOutputFilename, FileMode.Create, _
               FileAccess.Write)

        Dim objICryptoTrans As ICryptoTransform = objDESProvider.CreateEncryptor()

        Dim objCryptoStream As New CryptoStream( _
            objFileStreamO, objICryptoTrans, _
               CryptoStreamMode.Write)

        ' The upper bound is Length - 1, so the array holds the whole input file. An empty file
        ' gives bound -1 and a zero-length array.
        Dim arrData(CInt(objFileStreamI.Length - 1)) As Byte

        Try
            objFileStreamI.Read(arrData, 0, arrData.Length)
            objCryptoStream.Write(arrData, 0, arrData.Length)

        Catch ex As Exception
            ' Wraps any read or write failure and keeps the original exception as the inner
            ' exception.
            Throw New Exception( _
               "错误：导出文件时发生异常错误", ex)
        Finally
            ' Closing the CryptoStream first writes the final padded block into the output file
            ' before that file is closed.
            objCryptoStream.Close()
            objFileStreamI.Close()
            objFileStreamO.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Undoes EncryptFile when given the same sKey. The decrypted bytes are read as text by a
    ''' StreamReader and written back out by a StreamWriter.
    ''' </summary>
    Public Sub DecryptFile(ByVal sInputFilename As String, _
       ByVal sOutputFilename As String, _
          ByVal sKey As String)

        Dim objDESProvider As New DESCryptoServiceProvider()
        objDESProvider.Key = System.Text.Encoding.ASCII.GetBytes(sKey)
        objDESProvider.IV = System.Text.Encoding.ASCII.GetBytes(sKey)

        objFileStream = New FileStream(sInputFilename, FileMode.Open, FileAccess.Read)

        Dim objICryptoTrans As ICryptoTransform = _
            objDESProvider.CreateDecryptor()

        Dim objCryptoStream As CryptoStream = _
           New CryptoStream(objFileStream, objICryptoTrans, CryptoStreamMode.Read)
        Try
            ' Both branches write the same content. The Else branch deletes an existing output
            ' file first.
            If (File.Exists(sOutputFilename) = False) Then

                objSW = New StreamWriter(sOutputFilename)
                objSW.Write(New StreamReader(objCryptoStream).ReadToEnd)
                objSW.Flush()
            Else
                File.Delete(sOutputFilename)
                objSW = New StreamWriter(sOutputFilename)
                objSW.Write(New StreamReader(objCryptoStream).ReadToEnd)
                objSW.Flush()
            End If
        Catch ex As Exception
            Throw New Exception( _
               "错误：加载文件时出现错误", ex)
        Finally
            objFileStream.Close()
            objSW.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the operating system's file encryption for the current user account, separate from
    ''' the DES methods here.
    ''' </summary>
    Public Sub AddEncryption(ByVal FileName As String)
        File.Encrypt(FileName)
    End Sub

    Public Sub DeleteFile(ByVal FileName As String)
        File.Delete(FileName)
    End Sub

    ''' <summary>
    ''' Only the first 8 characters of strEncrKey are used, so a shorter key throws in Substring.
    ''' The IV is fixed, so the same text and key always give the same Base64 result.
    ''' FlushFinalBlock pads the input to whole 8-byte blocks, so "abc" becomes one block and 12
    ''' Base64 characters.
    ''' </summary>
    Public Shared Function DesEncrypt(ByVal strText As String, ByVal strEncrKey As String) As String
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

        Dim byKey() As Byte = System.Text.Encoding.UTF8.GetBytes(strEncrKey.Substring(0, 8))
        Dim des As New DESCryptoServiceProvider()
        Dim inputByteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(strText)
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim cs As New CryptoStream(ms, des.CreateEncryptor(byKey, IV), CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        cs.FlushFinalBlock()
        Return Convert.ToBase64String(ms.ToArray())
    End Function

    ''' <summary>
    ''' Needs the same first 8 key characters and IV as DesEncrypt. FlushFinalBlock removes the
    ''' padding before the bytes are read back as UTF-8 text.
    ''' </summary>
    Public Shared Function DesDecrypt(ByVal strText As String, ByVal sDecrKey As String) As String
        Dim IV() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

        Dim byKey() As Byte = System.Text.Encoding.UTF8.GetBytes(sDecrKey.Substring(0, 8))
        Dim des As New DESCryptoServiceProvider()
        Dim inputByteArray() As Byte = Convert.FromBase64String(strText)
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
        Dim cs As CryptoStream = New CryptoStream(ms, des.CreateDecryptor(byKey, IV), CryptoStreamMode.Write)
        cs.Write(inputByteArray, 0, inputByteArray.Length)
        cs.FlushFinalBlock()
        Return System.Text.Encoding.UTF8.GetString(ms.ToArray())
    End Function

End Class
