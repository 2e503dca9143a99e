Imports TorriZa.EduExamManage.InputOuputData

' AddEncrypt's string encryption (DecryptFile is read back in ExportTests' packages).
Public Class AddEncryptTests
    <Fact>
    Public Sub DesDecryptUndoesDesEncrypt()
        Dim secret As String = AddEncrypt.DesEncrypt("考生 0001：张三", frmOutPutXML.STR_KEY)
        Assert.DoesNotContain("张三", Text.Encoding.UTF8.GetString(Convert.FromBase64String(secret)))
        Assert.Equal("考生 0001：张三", AddEncrypt.DesDecrypt(secret, frmOutPutXML.STR_KEY))
    End Sub
End Class
