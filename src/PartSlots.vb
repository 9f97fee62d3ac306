Option Strict Off
Option Explicit On
''' <summary>
''' What the Add forms share: the licence's part limit, a free spot on the canvas and filling a
''' MosaicPart slot the way FindConnections, PositionPart and the paint routines read it.
''' </summary>
Module PartSlots

    ''' <summary>Side codes for the neighbour choices CH3, CH2, CH and no hydrogen.</summary>
    Public ReadOnly NeighborCodes() As Short = {3, 4, 5, 2}
    ''' <summary>Side codes for the double-bond partners =CH2, =CH- and =C&lt;.</summary>
    Public ReadOnly PartnerCodes() As Short = {4, 5, 9}

    ''' <summary>
    ''' Returns the slot for a new part, NumParts + 1, while NumParts is below PartLimit.
    ''' Past the limit it says so and returns -1.
    ''' </summary>
    Public Function NewPartSlot() As Integer
        If NumParts >= PartLimit Then
            Strng = "Your license is limited to " & (PartLimit + 1) & " parts.  No more parts can be added."
            OKMessage.DefInstance.ShowDialog()
            Return -1
        End If
        Return NumParts + 1
    End Function

    ''' <summary>
    ''' Makes Slot a part of the given kind with no bonds. Sides lists the codes from side 0 up;
    ''' every other side is 0, and 999 in MatchedPart means that side touches no part.
    ''' </summary>
    Public Sub FillPart(ByVal Slot As Integer, ByVal PartName As String, ByVal Shape As Short, ByVal Color As Short, ByVal NumSides As Short, ByVal Value As Short, ByVal Sides() As Short)
        Dim Count As Integer
        MosaicPart(Slot).Name = PartName
        MosaicPart(Slot).Shape = Shape
        MosaicPart(Slot).Color = Color
        MosaicPart(Slot).NumSides = NumSides
        MosaicPart(Slot).Value = Value
        MosaicPart(Slot).Bonded = False
        For Count = 0 To 8
            MosaicPart(Slot).Side(Count) = 0
            MosaicPart(Slot).MatchedPart(Count) = 999
            MosaicPart(Slot).MatchedSide(Count) = 0
        Next
        For Count = 0 To UBound(Sides)
            MosaicPart(Slot).Side(Count) = Sides(Count)
        Next
    End Sub

    ''' <summary>
    ''' Puts a new part, turned to angle 0, on the first spot of a grid below the buttons that no
    ''' placed part covers, and makes it the highest slot in use. The spots are 170 pixels apart,
    ''' more than any two tiles need, so a new part touches none.
    ''' </summary>
    Public Sub PlaceNewPart(ByVal Slot As Integer)
        Dim Spot, Other As Integer
        Dim X, Y As Single
        Dim Free As Boolean
        For Spot = 0 To 24
            X = 100 + 170 * (Spot Mod 5)
            Y = 200 + 170 * (Spot \ 5)
            Free = True
            For Other = 0 To NumParts
                If Other <> Slot And MosaicPart(Other).Center(1) > 0 And Math.Abs(MosaicPart(Other).Center(1) - X) < 170 And Math.Abs(MosaicPart(Other).Center(2) - Y) < 170 Then Free = False
            Next
            If Free Then Exit For
        Next
        MosaicPart(Slot).Center(1) = X
        MosaicPart(Slot).Center(2) = Y
        MosaicPart(Slot).Angle = 0
        NumParts = Slot
        Form1.DefInstance.Redraw()
    End Sub

End Module
