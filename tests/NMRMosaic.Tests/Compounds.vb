''' <summary>
''' Builds the compounds of Problems.dat on the canvas as a student does: each part through its
''' Add form, each bond by dragging a part against another with the canvas's own mouse handlers.
''' Every compound takes three parts or fewer, the unlicensed limit.
''' </summary>
Public Module Compounds

    ''' <summary>Problem, compound (0 = A) and builder of every answer in Problems.dat.</summary>
    Public ReadOnly Answers As Tuple(Of Integer, Integer, Action)() = {
        Tuple.Create(0, 0, CType(AddressOf Ethanol, Action)),
        Tuple.Create(0, 1, CType(AddressOf Acetone, Action)),
        Tuple.Create(1, 0, CType(AddressOf Propene, Action)),
        Tuple.Create(1, 1, CType(AddressOf Toluene, Action))}

    ''' <summary>Shows an Add form as Form1's button does, lets Choose set it up, and clicks Add.</summary>
    Public Sub Add(ByVal Maker As Form, Optional ByVal Choose As Action = Nothing)
        Run(Sub()
                Maker.Show()
                If Choose IsNot Nothing Then Choose()
                CType(Maker.Controls("AddPart"), Button).PerformClick()
            End Sub)
    End Sub

    Public Sub AddMethylWanting(ByVal Neighbor As Integer)
        Add(AddMethyl.DefInstance, Sub() AddMethyl.DefInstance.Neighbor1.SelectedIndex = Neighbor)
    End Sub

    Public Sub AddGroup(ByVal Group As String)
        Add(AddFunctGrp.DefInstance, Sub() AddFunctGrp.DefInstance.GroupList.SelectedIndex = Array.IndexOf(AddFunctGrp.GroupNames, Group))
    End Sub

    ''' <summary>Drags part Slot to the point Distance pixels from part Target's center at Degrees.</summary>
    Public Sub DragNextTo(ByVal Slot As Integer, ByVal Target As Integer, ByVal Distance As Double, Optional ByVal Degrees As Double = 0)
        Dim Radians = Degrees * Math.PI / 180
        Drag(MosaicPart(Slot).Center(1), MosaicPart(Slot).Center(2), CSng(MosaicPart(Target).Center(1) + Distance * Math.Cos(Radians)), CSng(MosaicPart(Target).Center(2) + Distance * Math.Sin(Radians)))
    End Sub

    ''' <summary>CH3-CH2-OH.</summary>
    Public Sub Ethanol()
        AddMethylWanting(1)
        Add(AddMethylene.DefInstance, Sub()
                                          AddMethylene.DefInstance.SingleBonds.Checked = True
                                          AddMethylene.DefInstance.Neighbor1.SelectedIndex = 0
                                          AddMethylene.DefInstance.Neighbor2.SelectedIndex = 3
                                      End Sub)
        AddGroup("Alcohol")
        DragNextTo(1, 0, 70)
        DragNextTo(2, 1, 75)
    End Sub

    ''' <summary>CH3-CO-CH3.</summary>
    Public Sub Acetone()
        AddMethylWanting(3)
        AddGroup("Ketone")
        AddMethylWanting(3)
        DragNextTo(1, 0, 70)
        DragNextTo(2, 1, 75)
    End Sub

    ''' <summary>CH2=CH-CH3: the methyl goes against the =CH- side that asks for CH3.</summary>
    Public Sub Propene()
        Add(AddMethylene.DefInstance, Sub()
                                          AddMethylene.DefInstance.Alkene.Checked = True
                                          AddMethylene.DefInstance.Partner.SelectedIndex = 1
                                      End Sub)
        Add(AddMethine.DefInstance, Sub()
                                        AddMethine.DefInstance.Alkene.Checked = True
                                        AddMethine.DefInstance.Partner.SelectedIndex = 0
                                        AddMethine.DefInstance.Other.SelectedIndex = 0
                                    End Sub)
        AddMethylWanting(2)
        DragNextTo(1, 0, 50)
        Dim CH3Side = Array.FindIndex(MosaicPart(1).Side, Function(Code) Code = 3)
        DragNextTo(2, 1, 60, MosaicPart(1).Angle - 120 * CH3Side)
    End Sub

    ''' <summary>C6H5-CH3.</summary>
    Public Sub Toluene()
        AddGroup("Phenyl")
        AddMethylWanting(3)
        DragNextTo(1, 0, 100)
    End Sub
End Module
