Option Strict Off
Option Explicit On
''' <summary>
''' Adds a carbon without hydrogen: C4 with four single bonds, or an alkene =C< whose side 0
''' is the double bond and sides 1 and 2 its two other neighbours.
''' </summary>
Public Class AddQuat

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As AddQuat
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As AddQuat
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New AddQuat()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As AddQuat)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub AddPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPart.Click
        Dim Slot As Integer
        Slot = NewPartSlot()
        If Slot < 0 Then Exit Sub
        If Alkene.Checked Then
            FillPart(Slot, "Alkene", 2, 3, 3, -6, New Short() {9, 2, 2})
        Else
            FillPart(Slot, "C4", 1, 3, 4, -7, New Short() {8, 8, 8, 8})
        End If
        Me.Hide()
        PlaceNewPart(Slot)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Hide()
    End Sub

End Class
