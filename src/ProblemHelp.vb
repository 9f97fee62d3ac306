Option Strict Off
Option Explicit On
''' <summary>
''' How to use the practice problems window, shown by its Help button.
''' </summary>
Public Class ProblemHelp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As ProblemHelp
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As ProblemHelp
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New ProblemHelp()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As ProblemHelp)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub CloseHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseHelp.Click
        Me.Close()
    End Sub

End Class
