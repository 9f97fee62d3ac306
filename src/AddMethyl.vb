Option Strict Off
Option Explicit On
''' <summary>
''' Adds a methyl (CH3) tile. Its side 0 asks for the one neighbour the signal's splitting shows:
''' CH3, CH2, CH or a group without hydrogen.
''' </summary>
Public Class AddMethyl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Neighbor1.SelectedIndex = 0
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As AddMethyl
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As AddMethyl
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New AddMethyl()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As AddMethyl)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub AddPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPart.Click
        Dim Slot As Integer
        Slot = NewPartSlot()
        If Slot < 0 Then Exit Sub
        FillPart(Slot, "Methyl", 1, 1, 4, -1, New Short() {NeighborCodes(Neighbor1.SelectedIndex), 1, 1, 1})
        Me.Hide()
        PlaceNewPart(Slot)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Hide()
    End Sub

End Class
