Option Strict Off
Option Explicit On
''' <summary>
''' Asks for the name under which solved problems are saved. OK keeps the typed name in
''' sYourName; the other button sets the value that turns saving off for the session.
''' </summary>
Public Class YourName

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As YourName
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As YourName
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New YourName()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As YourName)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        sYourName = Trim(NameBox.Text)
        Me.Close()
    End Sub

    Private Sub NoSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoSave.Click
        ' ReadProblems takes this value as "saving off, read no progress".
        sYourName = "!)@(#*$&%^"
        Me.Close()
    End Sub

End Class
