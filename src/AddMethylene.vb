Option Strict Off
Option Explicit On
''' <summary>
''' Adds a methylene tile: a CH2 whose sides 0 and 2 ask for its two neighbours, or an alkene
''' =CH2 whose side 0 asks for its double-bond partner.
''' </summary>
Public Class AddMethylene

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Neighbor1.SelectedIndex = 0
        Neighbor2.SelectedIndex = 0
        Partner.SelectedIndex = 0
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As AddMethylene
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As AddMethylene
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New AddMethylene()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As AddMethylene)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub AddPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPart.Click
        Dim Slot As Integer
        Slot = NewPartSlot()
        If Slot < 0 Then Exit Sub
        If Alkene.Checked Then
            FillPart(Slot, "AlkeneH2", 2, 2, 3, -4, New Short() {PartnerCodes(Partner.SelectedIndex), 1, 1})
        Else
            FillPart(Slot, "Methylene", 1, 2, 4, -2, New Short() {NeighborCodes(Neighbor1.SelectedIndex), 1, NeighborCodes(Neighbor2.SelectedIndex), 1})
        End If
        Me.Hide()
        PlaceNewPart(Slot)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Hide()
    End Sub

End Class
