Option Strict Off
Option Explicit On
''' <summary>
''' Asks the question in Strng. Yes and No leave "Yes" or "No" in YesNoAnswer. Callers open it
''' with ShowDialog.
''' </summary>
Public Class YesNoChoice

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As YesNoChoice
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As YesNoChoice
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New YesNoChoice()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As YesNoChoice)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub YesNoChoice_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' Closing the window without choosing counts as No.
        If Me.Visible Then
            Message.Text = Strng
            YesNoAnswer = "No"
        End If
    End Sub

    Private Sub Yes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Yes.Click
        YesNoAnswer = "Yes"
        Me.Close()
    End Sub

    Private Sub No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles No.Click
        YesNoAnswer = "No"
        Me.Close()
    End Sub

End Class
