Option Strict Off
Option Explicit On
''' <summary>
''' Asks for the licence key. OK hands the typed key back in Strng and Cancel hands back an
''' empty string, which GetLicenseKey answers with a choice to try again or exit.
''' </summary>
Public Class GetKeyFromServer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As GetKeyFromServer
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As GetKeyFromServer
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New GetKeyFromServer()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As GetKeyFromServer)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Strng = Trim(LicenseKey.Text)
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Strng = ""
        Me.Close()
    End Sub

End Class
