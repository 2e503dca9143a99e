Imports TorriZa.EduExamManage.InputOuputData

' AddEncrypt's string encryption, its keys and its file decryption (the packages are read back in ExportTests).
Public Class AddEncryptTests
    <Fact>
    Public Sub DesDecryptUndoesDesEncrypt()
        Dim secret As String = AddEncrypt.DesEncrypt("考生 0001：张三", frmOutPutXML.STR_KEY)
        Assert.DoesNotContain("张三", Text.Encoding.UTF8.GetString(Convert.FromBase64String(secret)))
        Assert.Equal("考生 0001：张三", AddEncrypt.DesDecrypt(secret, frmOutPutXML.STR_KEY))
        ' A longer key counts with its first eight characters, in both directions.
        Assert.Equal("考生 0001：张三", AddEncrypt.DesDecrypt(AddEncrypt.DesEncrypt("考生 0001：张三", "PASSWORD2026"), "PASSWORD2026"))
    End Sub

    ' A key's bytes of 128 or more no longer all turn into "?": about one character in 128 is one.
    <Fact>
    Public Sub GeneratedKeysKeepTheirBytesApart()
        Dim keys As String = String.Concat(Enumerable.Range(0, 50).Select(Function(i) New AddEncrypt().GenerateKey()))
        Assert.Equal(400, keys.Length)
        Assert.InRange(keys.Count(Function(c) c = "?"c), 0, 40)
    End Sub

    <Fact>
    Public Sub DecryptFileLetsGoOfThePackage()
        Dim folder As String = NewFolder()
        Dim xml As String = Path.Combine(folder, "一中.XML"), package As String = Path.Combine(folder, "一中.ETOP")
        IO.File.WriteAllText(xml, "<学生信息 />")
        Dim crypt As New AddEncrypt
        crypt.EncryptFile(xml, package, frmOutPutXML.STR_KEY)
        crypt.DecryptFile(package, xml, frmOutPutXML.STR_KEY)
        Assert.Equal("<学生信息 />", IO.File.ReadAllText(xml))
        Using New FileStream(package, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
    End Sub
End Class
