Option Strict Off
Option Explicit On
''' <summary>
''' How to use the canvas. Form1 shows it at every start and from its Help button; it stays on
''' top while it is up, and CheckLicense clears TopMost before its dialogs.
''' </summary>
Public Class HelpWindow

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As HelpWindow
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As HelpWindow
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New HelpWindow()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As HelpWindow)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub CloseHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseHelp.Click
        Me.Close()
    End Sub

End Class
