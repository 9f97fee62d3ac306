Option Strict Off
Option Explicit On
''' <summary>
''' Shows the message in Strng until OK is clicked. Callers open it with ShowDialog.
''' </summary>
Public Class OKMessage

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As OKMessage
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As OKMessage
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New OKMessage()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As OKMessage)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    ' The same form is shown again for each message, so the text is taken each time it appears.
    Private Sub OKMessage_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then Message.Text = Strng
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Me.Close()
    End Sub

End Class
