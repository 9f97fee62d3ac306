Option Strict Off
Option Explicit On
''' <summary>
''' Adds a functional group tile. All groups are yellow; their bond sides carry code 8. EditFunctGrp
''' turns a group into another one through MakeGroup, the same code that fills a new slot here.
''' </summary>
Public Class AddFunctGrp

    ''' <summary>The list the student picks from, in the order of GroupNames.</summary>
    Public Shared ReadOnly GroupLabels() As String = {"Alcohol -OH", "Ether -O-", "Ketone -CO-", "Aldehyde -CHO", "Acid -COOH", "Ester -COO-", "Chloride -Cl", "Bromide -Br", "Iodide -I", "Nitrile -CN", "Amine -NH2", "Amine -NH-", "Amine -N<", "Ammonium -N+<", "Phenyl -C6H5", "Ortho -C6H4-", "Meta -C6H4-", "Para -C6H4-"}
    ''' <summary>The Name of each group as Form1_Paint and ViewStructure_Paint draw it.</summary>
    Public Shared ReadOnly GroupNames() As String = {"Alcohol", "Ether", "Ketone", "Aldehyde", "Acid", "Ester", "Chloride", "Bromide", "Iodide", "Nitrile", "NH2", "NH", "N", "Amine4", "Phenyl", "Ortho", "Meta", "Para"}

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        GroupList.Items.AddRange(GroupLabels)
        GroupList.SelectedIndex = 0
    End Sub

#Region "Upgrade Support "
    Private Shared FormDefInstance As AddFunctGrp
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As AddFunctGrp
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New AddFunctGrp()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As AddFunctGrp)
            FormDefInstance = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Makes Slot the group at Group in GroupNames, with no bonds; Center and Angle are left as
    ''' they are. Values run from -8 for Alcohol to -25 for Para. Squares bond on side 0, and
    ''' Ether, Ketone and Ester on side 2 as well. The amine triangles bond on side 0, NH also on
    ''' side 2 and N on all three. Rings bond on side 1, and Ortho, Meta and Para also on side 2, 3
    ''' or 4.
    ''' </summary>
    Public Shared Sub MakeGroup(ByVal Slot As Integer, ByVal Group As Integer)
        Dim Sides() As Short
        Dim Shape, NumSides As Short
        Shape = 1
        NumSides = 4
        Select Case GroupNames(Group)
            Case "Ether", "Ketone", "Ester"
                Sides = New Short() {8, 1, 8, 1}
            Case "Amine4"
                Sides = New Short() {8, 8, 8, 8}
            Case "NH2"
                Sides = New Short() {8, 1, 1}
            Case "NH"
                Sides = New Short() {8, 1, 8}
            Case "N"
                Sides = New Short() {8, 8, 8}
            Case "Phenyl", "Ortho", "Meta", "Para"
                Shape = 3
                NumSides = 6
                Sides = New Short() {0, 8, 1, 1, 1, 1, 1}
                If GroupNames(Group) <> "Phenyl" Then Sides(Group - 13) = 8
            Case Else
                Sides = New Short() {8, 1, 1, 1}
        End Select
        ' The amines are triangles.
        If UBound(Sides) = 2 Then
            Shape = 4
            NumSides = 3
        End If
        FillPart(Slot, GroupNames(Group), Shape, 3, NumSides, -8 - Group, Sides)
    End Sub

    Private Sub AddPart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPart.Click
        Dim Slot As Integer
        Slot = NewPartSlot()
        If Slot < 0 Then Exit Sub
        MakeGroup(Slot, GroupList.SelectedIndex)
        Me.Hide()
        PlaceNewPart(Slot)
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Hide()
    End Sub

End Class
