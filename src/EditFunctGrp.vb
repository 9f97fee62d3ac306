Option Strict Off
Option Explicit On
''' <summary>
''' Opened by releasing the right mouse button on the canvas. It works on CurrentPart, the part
''' the button went down on, whose bonds MouseDown has already freed, and keeps that part in
''' EditPieceNum while it is open. Only a part that AddFunctGrp made can be changed, into another
''' group of the same list, in place.
''' </summary>
Public Class EditFunctGrp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        GroupList.Items.AddRange(AddFunctGrp.GroupLabels)
        GroupList.SelectedIndex = 0
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As EditFunctGrp
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As EditFunctGrp
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New EditFunctGrp()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As EditFunctGrp)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub EditFunctGrp_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible Then
            EditPieceNum = CurrentPart
            PartLabel.Text = "Change " & MosaicPart(EditPieceNum).Name & " to:"
        Else
            EditPieceNum = -99
        End If
    End Sub

    Private Sub AddPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPart.Click
        If Array.IndexOf(AddFunctGrp.GroupNames, MosaicPart(EditPieceNum).Name) < 0 Then
            Strng = "Only functional groups can be changed."
            OKMessage.DefInstance.ShowDialog()
        Else
            AddFunctGrp.MakeGroup(EditPieceNum, GroupList.SelectedIndex)
        End If
        Me.Hide()
        Form1.DefInstance.Redraw()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Hide()
    End Sub

End Class
