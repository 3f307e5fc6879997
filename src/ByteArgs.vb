''' <summary>
''' Carries download progress: bytes received so far and the expected total.
''' </summary>
Public Class ByteArgs

#Region "Public Properties"
    Public Property Downloaded() As Integer
    Public Property Total() As Integer
#End Region

End Class
