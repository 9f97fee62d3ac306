Option Strict Off
Option Explicit On
''' <summary>
''' Adds a methine tile: a CH whose sides 0, 1 and 2 ask for its three neighbours, or an alkene
''' =CH- whose side 0 asks for its double-bond partner and side 2 for its other neighbour.
''' </summary>
Public Class AddMethine

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Neighbor1.SelectedIndex = 0
        Neighbor2.SelectedIndex = 0
        Neighbor3.SelectedIndex = 0
        Partner.SelectedIndex = 0
        Other.SelectedIndex = 0
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As AddMethine
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As AddMethine
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New AddMethine()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As AddMethine)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub AddPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPart.Click
        Dim Slot As Integer
        Slot = NewPartSlot()
        If Slot < 0 Then Exit Sub
        If Alkene.Checked Then
            FillPart(Slot, "AlkeneH", 2, 0, 3, -5, New Short() {PartnerCodes(Partner.SelectedIndex), 1, NeighborCodes(Other.SelectedIndex)})
        Else
            FillPart(Slot, "Methine", 1, 0, 4, -3, New Short() {NeighborCodes(Neighbor1.SelectedIndex), NeighborCodes(Neighbor2.SelectedIndex), NeighborCodes(Neighbor3.SelectedIndex), 1})
        End If
        Me.Hide()
        PlaceNewPart(Slot)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Hide()
    End Sub

End Class
