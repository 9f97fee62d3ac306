''' <summary>
''' The Add forms, the right-click editor and the canvas's own mouse handlers working on the
''' parts they make, unlicensed (three parts).
''' </summary>
Public Class PartsTests

    ''' <summary>Starts a fresh unlicensed canvas, declining the purchase.</summary>
    Private Shared Sub StartCanvas()
        Fresh()
        StartForm1("No")
    End Sub

    ''' <summary>
    ''' The expected NumSides is the number of Sides values, less one when Shape is 3: Meta passes
    ''' seven values and expects 6.
    ''' </summary>
    Private Shared Sub AssertPart(ByVal Slot As Integer, ByVal Name As String, ByVal Shape As Integer, ByVal Color As Integer, ByVal Value As Integer, ByVal Sides() As Short)
        Dim Part = MosaicPart(Slot)
        Assert.Equal(Name, Part.Name)
        Assert.Equal({Shape, Color, Value, Sides.Length - If(Shape = 3, 1, 0)}, {CInt(Part.Shape), CInt(Part.Color), CInt(Part.Value), CInt(Part.NumSides)})
        Assert.Equal(Sides, Part.Side.Take(Sides.Length).ToArray())
        ' Every MatchedPart entry must be 999, the value an unbonded side holds in these tests,
        ' since a newly added part touches nothing.
        Assert.All(Part.MatchedPart, Sub(Matched) Assert.Equal(999S, Matched))
        Assert.False(Part.Bonded)
        ' Center(1) and Center(2) are the part's X and Y on the canvas; the test only bounds them,
        ' because where a new part lands is not fixed.
        Assert.True(Part.Center(1) > 0 And Part.Center(2) > 100)
    End Sub

    <Fact>
    Public Sub AddFormsFillTheirSlotsAsTheCanvasReadsThem()
        StartCanvas()
        AddMethylWanting(1)
        Add(AddMethylene.DefInstance, Sub()
                                          AddMethylene.DefInstance.Neighbor1.SelectedIndex = 0
                                          AddMethylene.DefInstance.Neighbor2.SelectedIndex = 3
                                      End Sub)
        Add(AddMethylene.DefInstance, Sub()
                                          AddMethylene.DefInstance.Alkene.Checked = True
                                          AddMethylene.DefInstance.Partner.SelectedIndex = 2
                                      End Sub)
        ' Slots fill in the order the parts were added, starting at 0, so each Add form's result
        ' is checked in its own slot.
        AssertPart(0, "Methyl", 1, 1, -1, {4, 1, 1, 1})
        AssertPart(1, "Methylene", 1, 2, -2, {3, 1, 2, 1})
        AssertPart(2, "AlkeneH2", 2, 2, -4, {9, 1, 1})
        Assert.NotEqual(MosaicPart(0).Center(1), MosaicPart(1).Center(1))

        ' Setting NumParts back to -1 empties the canvas without Clear, so no licence dialog
        ' appears, and the next three parts overwrite slots 0 to 2 under the three-part limit.
        NumParts = -1
        Add(AddMethine.DefInstance, Sub() AddMethine.DefInstance.Neighbor3.SelectedIndex = 2)
        Add(AddMethine.DefInstance, Sub()
                                        AddMethine.DefInstance.Alkene.Checked = True
                                        AddMethine.DefInstance.Partner.SelectedIndex = 1
                                        AddMethine.DefInstance.Other.SelectedIndex = 3
                                    End Sub)
        Add(AddQuat.DefInstance)
        AssertPart(0, "Methine", 1, 0, -3, {3, 3, 5, 1})
        AssertPart(1, "AlkeneH", 2, 0, -5, {5, 1, 2})
        AssertPart(2, "C4", 1, 3, -7, {8, 8, 8, 8})

        NumParts = -1
        Add(AddQuat.DefInstance, Sub() AddQuat.DefInstance.Alkene.Checked = True)
        AddGroup("Ketone")
        AddGroup("Meta")
        AssertPart(0, "Alkene", 2, 3, -6, {9, 2, 2})
        AssertPart(1, "Ketone", 1, 3, -10, {8, 1, 8, 1})
        AssertPart(2, "Meta", 3, 3, -24, {0, 8, 1, 8, 1, 1, 1})

        NumParts = -1
        AddGroup("NH")
        AddGroup("Amine4")
        AssertPart(0, "NH", 4, 3, -19, {8, 1, 8})
        AssertPart(1, "Amine4", 1, 3, -21, {8, 8, 8, 8})
    End Sub

    <Fact>
    Public Sub FourthPartIsRefused()
        StartCanvas()
        Add(AddMethyl.DefInstance)
        Add(AddMethyl.DefInstance)
        Add(AddMethyl.DefInstance)
        Seen.Clear()
        ' Answer with no replies only starts the ticker, so the refusal's OKMessage is closed with
        ' OK and its text recorded; Seen was cleared first so that only this text remains.
        Run(Sub() Answer())
        Add(AddFunctGrp.DefInstance)
        Assert.Equal({"Your license is limited to 3 parts.  No more parts can be added."}, Seen)
        ' NumParts staying 2 and slot 2 still holding a Methyl show that the refused fourth part
        ' wrote nothing.
        Assert.Equal(2, NumParts)
        Assert.Equal("Methyl", MosaicPart(2).Name)
    End Sub

    <Fact>
    Public Sub MatchingSidesBondIntoOneMolecule()
        StartCanvas()
        ' CH3 (asks for CH2), CH2 (asks for CH3 and a group) and an alcohol, each dragged against
        ' the one before; see Compounds.Ethanol.
        Ethanol()
        Dim Methyl = MosaicPart(0), Methylene = MosaicPart(1), Alcohol = MosaicPart(2)
        ' The CH2 turned its CH3 side to the CH3 and snapped 80 pixels right of it; its group side
        ' then pointed right, where the alcohol's side 0 met it.
        Assert.Equal({-4S, -3S, -2S, -8S}, {Methyl.Side(0), Methylene.Side(0), Methylene.Side(2), Alcohol.Side(0)})
        ' A bond is recorded on both sides: Methyl side 0 points to part 1, side 0, and Methylene
        ' side 0 points back to part 0, side 0.
        Assert.Equal({1S, 0S, 0S, 0S}, {Methyl.MatchedPart(0), Methyl.MatchedSide(0), Methylene.MatchedPart(0), Methylene.MatchedSide(0)})
        Assert.Equal({2S, 0S, 1S, 2S}, {Methylene.MatchedPart(2), Methylene.MatchedSide(2), Alcohol.MatchedPart(0), Alcohol.MatchedSide(0)})
        ' Both bonded parts keep the Methyl's Y and sit 80 pixels apart along X, each turned to an
        ' Angle of 180.
        Assert.Equal({Methyl.Center(1) + 80, Methyl.Center(2), 180}, {Methylene.Center(1), Methylene.Center(2), MosaicPart(1).Angle})
        Assert.Equal({Methyl.Center(1) + 160, Methyl.Center(2), 180}, {Alcohol.Center(1), Alcohol.Center(2), MosaicPart(2).Angle})
        Assert.True(MosaicPart(0).Bonded And MosaicPart(1).Bonded And MosaicPart(2).Bonded)
        Run(Sub()
                Form1.DefInstance.GetStructureCode.Visible = True
                ' PerformClick raises Click only on a button that can be selected, so
                ' GetStructureCode is made visible first.
                Form1.DefInstance.GetStructureCode.PerformClick()
                Assert.Equal(".8.2.1", Form1.DefInstance.TextBox1.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub MethylBondsToAPhenylRing()
        StartCanvas()
        Toluene()
        Dim Phenyl = MosaicPart(0), Methyl = MosaicPart(1)
        Assert.Equal({-8S, -2S}, {Phenyl.Side(1), Methyl.Side(0)})
        Assert.Equal({1S, 0S, 0S, 1S}, {Phenyl.MatchedPart(1), Phenyl.MatchedSide(1), Methyl.MatchedPart(0), Methyl.MatchedSide(0)})
        ' The centres are about 109 pixels apart, found as the rounded straight-line distance
        ' between the ring's centre and the methyl's centre.
        Assert.Equal(109.0, Math.Round(Math.Sqrt((Methyl.Center(1) - Phenyl.Center(1)) ^ 2 + (Methyl.Center(2) - Phenyl.Center(2)) ^ 2)))

        ' A para ring holding one methyl on side 1, dropped next to a second methyl, bonds it on
        ' side 4, which a four-sided neighbour's side count must not cut off.
        NumParts = -1
        AddGroup("Para")
        AddMethylWanting(3)
        AddMethylWanting(3)
        ' The first methyl is bonded to the ring before the second one is brought up, so the
        ' second bond is made with side 1 already taken.
        DragNextTo(1, 0, 100)
        DragNextTo(0, 2, 110)
        Dim Para = MosaicPart(0), Second = MosaicPart(2)
        Assert.Equal({-8S, -8S, -2S, -2S}, {Para.Side(1), Para.Side(4), MosaicPart(1).Side(0), Second.Side(0)})
        ' The second methyl's side 0 points to the ring's side 4, and the ring's side 4 points
        ' back to part 2.
        Assert.Equal({2S, 0S, 0S, 4S}, {Para.MatchedPart(4), Para.MatchedSide(4), Second.MatchedPart(0), Second.MatchedSide(0)})
    End Sub

    <Fact>
    Public Sub AlkeneCarbonsBondThroughTheirDoubleBondSides()
        StartCanvas()
        ' =CH2 (asks for =CH-), =CH- (asks for =CH2 and CH3) and a CH3 (asks for CH).
        Propene()
        Dim AlkeneH2 = MosaicPart(0), AlkeneH = MosaicPart(1), Methyl = MosaicPart(2)
        Assert.Equal({-5S, -4S, -5S}, {AlkeneH2.Side(0), AlkeneH.Side(0), Methyl.Side(0)})
        Assert.Equal({1S, 0S, 1S}, {AlkeneH2.MatchedPart(0), AlkeneH.MatchedPart(0), Methyl.MatchedPart(0)})
        ' MatchedSide is an index into the partner's Side array, so this reads the side of =CH-
        ' that the CH3 bonded to.
        Assert.Equal(-3S, AlkeneH.Side(Methyl.MatchedSide(0)))
    End Sub

    <Fact>
    Public Sub SidesThatDoNotAgreeStayApart()
        StartCanvas()
        AddMethylWanting(0)
        Add(AddMethylene.DefInstance, Sub()
                                          AddMethylene.DefInstance.SingleBonds.Checked = True
                                          AddMethylene.DefInstance.Neighbor1.SelectedIndex = 0
                                          AddMethylene.DefInstance.Neighbor2.SelectedIndex = 0
                                      End Sub)
        Dim Methyl = MosaicPart(0), Methylene = MosaicPart(1)
        ' A near miss plays the bad sound.
        Run(Sub() Form1.DefInstance.PlaySound.Checked = True)
        ' The methylene is dropped 70 pixels from the methyl with sides that do not agree, so it
        ' stays exactly where it was dropped rather than snapping to 80.
        Drag(Methylene.Center(1), Methylene.Center(2), Methyl.Center(1) + 70, Methyl.Center(2))
        ' Unbonded sides keep their positive values; in the bonding tests the matched sides turn
        ' negative.
        Assert.Equal({3S, 3S, 3S}, {Methyl.Side(0), Methylene.Side(0), Methylene.Side(2)})
        Assert.Equal({999S, 999S}, {Methyl.MatchedPart(0), Methylene.MatchedPart(0)})
        Assert.Equal(Methyl.Center(1) + 70, Methylene.Center(1))
    End Sub

    <Fact>
    Public Sub BondedPartsMoveTogetherUntilARightDragFreesOne()
        StartCanvas()
        AddMethylWanting(0)
        Add(AddMethyl.DefInstance)
        Dim First = MosaicPart(0), Second = MosaicPart(1)
        ' The bond plays the only good-*.wav.
        Run(Sub() Form1.DefInstance.PlaySound.Checked = True)
        ' A drop at +70 ends at +80, so a matching pair is moved to the bond distance, not left
        ' where the mouse let go.
        Drag(Second.Center(1), Second.Center(2), First.Center(1) + 70, First.Center(2))
        Assert.Equal(First.Center(1) + 80, Second.Center(1))
        ' Only First is dragged, by 200 and 150; the next check shows that Second moved with it
        ' and stayed 80 to its right.
        Drag(First.Center(1), First.Center(2), First.Center(1) + 200, First.Center(2) + 150)
        Assert.Equal({First.Center(1) + 80, First.Center(2)}, {Second.Center(1), Second.Center(2)})
        Assert.Equal({-3S, -3S}, {First.Side(0), Second.Side(0)})

        ' A right drag moves the part and breaks the bond: Second ends 200 further on, at First +
        ' 80 + 200 = First + 280.
        Drag(Second.Center(1), Second.Center(2), Second.Center(1) + 200, Second.Center(2), MouseButtons.Right)
        Assert.Equal({3S, 3S, 999S, 999S}, {First.Side(0), Second.Side(0), First.MatchedPart(0), Second.MatchedPart(0)})
        Assert.False(MosaicPart(0).Bonded Or MosaicPart(1).Bonded)
        Assert.Equal(First.Center(1) + 280, Second.Center(1))
    End Sub

    <Fact>
    Public Sub RightClickEditorChangesOnlyFunctionalGroups()
        StartCanvas()
        AddGroup("Alcohol")
        Add(AddMethyl.DefInstance)
        Dim Alcohol = MosaicPart(0), Methyl = MosaicPart(1)
        Dim Spot = {Alcohol.Center(1), Alcohol.Center(2)}
        ' A right press and release at the same point opens the editor on the part under the
        ' pointer without moving it.
        Drag(Spot(0), Spot(1), Spot(0), Spot(1), MouseButtons.Right)
        Run(Sub()
                Assert.True(EditFunctGrp.DefInstance.Visible)
                Assert.Equal(0, EditPieceNum)
                EditFunctGrp.DefInstance.GroupList.SelectedIndex = 6
                EditFunctGrp.DefInstance.AddPart.PerformClick()
            End Sub)
        ' The values are made into strings so that they can be compared in one array: the alcohol
        ' becomes a Chloride with Value -14 and side 8, in the same slot and at the same spot.
        Assert.Equal({"Chloride", "-14", "8", CStr(Spot(0)), CStr(Spot(1))}, {MosaicPart(0).Name, CStr(MosaicPart(0).Value), CStr(Alcohol.Side(0)), CStr(Alcohol.Center(1)), CStr(Alcohol.Center(2))})
        ' After the edit is applied, EditPieceNum is set to -99, which no slot number can hold.
        Assert.Equal(-99, EditPieceNum)

        Drag(Methyl.Center(1), Methyl.Center(2), Methyl.Center(1), Methyl.Center(2), MouseButtons.Right)
        Run(Sub()
                ' Answer() starts the ticker so that the refusal's OKMessage is closed; Skip(1)
                ' passes over the purchase prompt from the start.
                Answer()
                EditFunctGrp.DefInstance.GroupList.SelectedIndex = 6
                EditFunctGrp.DefInstance.AddPart.PerformClick()
            End Sub)
        Assert.Equal({"Only functional groups can be changed."}, Seen.Skip(1))
        Assert.Equal({"Methyl", "-1"}, {MosaicPart(1).Name, CStr(MosaicPart(1).Value)})
    End Sub

    ''' <summary>True when a pixel within one of (X, Y) is black, as the structure's bonds are.</summary>
    Private Shared Function DarkNear(ByVal Picture As Bitmap, ByVal X As Double, ByVal Y As Double) As Boolean
        ' Range(-1, 3) yields -1, 0 and 1, so a 3 by 3 block around the rounded point is tested,
        ' and any pixel with brightness below 0.3 counts as dark.
        Return Enumerable.Range(-1, 3).Any(Function(i) Enumerable.Range(-1, 3).Any(Function(j) Picture.GetPixel(CInt(X) + i, CInt(Y) + j).GetBrightness() < 0.3))
    End Function

    <Fact>
    Public Sub OrthoRingShowsItsBondsOnSidesOneAndTwo()
        StartCanvas()
        AddGroup("Ortho")
        Run(Sub()
                ' On the canvas side 2 (at -120 degrees) is flat, and side 6 (at 0) is a round
                ' hydrogen side reaching past the hexagon's 69-pixel apothem.
                Dim Canvas As New Bitmap(Form1.DefInstance.Width, Form1.DefInstance.Height)
                Form1.DefInstance.DrawToBitmap(Canvas, New Rectangle(Point.Empty, Canvas.Size))
                Dim X = MosaicPart(0).Center(1), Y = MosaicPart(0).Center(2)
                ' Both points are about 75 pixels from the centre: (75, 0) at 0 degrees, and (-37,
                ' -65) at about -120 degrees (√(37² + 65²) ≈ 75). Only the round side reaches the
                ' first point in yellow.
                Assert.Equal({True, False}, {Canvas.GetPixel(X + 75, Y).ToArgb() = Color.Yellow.ToArgb(), Canvas.GetPixel(X - 37, Y - 65).ToArgb() = Color.Yellow.ToArgb()})
                ' View Structure draws a lone part centered at (50, 70), its bonds 25 to 35 pixels
                ' out: here at -60 and -120 degrees, none at 0.
                Form1.DefInstance.View_Structure.PerformClick()
                Dim Drawn As New Bitmap(ViewStructure.DefInstance.Width, ViewStructure.DefInstance.Height)
                ViewStructure.DefInstance.DrawToBitmap(Drawn, New Rectangle(Point.Empty, Drawn.Size))
                ' Measured from (50, 70), (65, 44) is 30 pixels out at -60 degrees, (35, 44) is 30
                ' out at -120, and (80, 70) is 30 out at 0, each inside the band of 25 to 35
                ' pixels.
                Assert.Equal({True, True, False}, {DarkNear(Drawn, 65, 44), DarkNear(Drawn, 35, 44), DarkNear(Drawn, 80, 70)})
            End Sub)
    End Sub

    <Fact>
    Public Sub ViewStructureDrawsTheParts()
        StartCanvas()
        Add(AddMethyl.DefInstance)
        Add(AddMethyl.DefInstance)
        Add(AddMethyl.DefInstance)
        Run(Sub()
                Form1.DefInstance.View_Structure.PerformClick()
                ' Refresh makes the view paint, so its size is checked after it has been drawn.
                ViewStructure.DefInstance.Refresh()
                Assert.True(ViewStructure.DefInstance.Visible And ViewStructureActive)
                ' Half the spread of the centers plus 150: (440 - 100) / 2 + 150 by 0 / 2 + 150.
                Assert.Equal({320, 150}, {ViewStructure.DefInstance.Width, ViewStructure.DefInstance.Height})
            End Sub)
    End Sub
End Class
