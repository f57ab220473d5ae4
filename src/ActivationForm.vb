''' <summary>
''' The licence prompt that PromptForActivation shows. It only collects the two fields; Form1
''' checks the code.
''' </summary>
Public Class ActivationForm
    Public Property Email As String
        Get
            Return txtEmail.Text
        End Get
        Set(value As String)
            txtEmail.Text = value
        End Set
    End Property

    Public ReadOnly Property ActivationCode As String
        Get
            Return txtActivationCode.Text
        End Get
    End Property
End Class
