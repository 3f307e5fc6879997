''' <summary>
''' Modal message box: Show stores the text and opens the dialog, and Load copies it into lblMsg
''' only when it is non-empty, otherwise keeping the designer text.
''' </summary>
Public Class dlgOK

    Private m_strMsg As String
    ''' <summary>
    ''' Blocks until the dialog closes.
    ''' </summary>
    Public Sub Show(strMsg As String)
        m_strMsg = strMsg
        ShowDialog()
    End Sub


    Property Msg() As String
        Get
            Return m_strMsg
        End Get
        Set
            m_strMsg = Value
        End Set
    End Property


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub dlgOK_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If IsNothing(m_strMsg) = False Then
            If m_strMsg.Length > 0 Then
                lblMsg.Text = m_strMsg
            End If
        End If
    End Sub

End Class
