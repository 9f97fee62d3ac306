Option Strict Off
Option Explicit On
''' <summary>
''' A ruler that stays on top of the practice window. The student moves it over a spectrum and
''' reads the steps of the integration curve off its scale to compare the numbers of hydrogens.
''' </summary>
Public Class Ruler

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As Ruler
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As Ruler
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New Ruler()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As Ruler)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Draws the scale up from the bottom edge: a tick every 5 pixels, a longer one every 25 and
    ''' a number every 50, so each numbered step is 50 pixels high.
    ''' </summary>
    Private Sub Ruler_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim Count, TickY, TickLength As Integer
        Dim TickPen As New Pen(Color.Black)
        Dim label1 As New Font("Arial", 8)
        For Count = 0 To (ClientSize.Height - 1) \ 5
            TickY = ClientSize.Height - 1 - 5 * Count
            If Count Mod 10 = 0 Then
                TickLength = 30
                e.Graphics.DrawString(CStr(Count \ 10), label1, Brushes.Black, 34, Math.Min(TickY - 6, ClientSize.Height - 14))
            ElseIf Count Mod 5 = 0 Then
                TickLength = 20
            Else
                TickLength = 10
            End If
            e.Graphics.DrawLine(TickPen, 0, TickY, TickLength, TickY)
        Next
        TickPen.Dispose()
        label1.Dispose()
    End Sub

    Private Sub Ruler_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Invalidate()
    End Sub

End Class
