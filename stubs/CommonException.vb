' Stand-in for the host library's exception for a user's mistake (TorriZa.BasicClass2.Common.CommonException).
Namespace TorriZa.BasicClass2.Common.CommonException
    Public Class UserException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
