Option Strict Off
Option Explicit On
''' <summary>
''' State shared by the canvas, the part forms, the dialogs and the practice problems.
''' </summary>
Module Globals

    ''' <summary>
    ''' One tile of the mosaic. Center(1) is x and Center(2) is y; a Center(1) above 0 marks a
    ''' placed part. Side(k) is the code of side k (negative once bonded), MatchedPart(k) and
    ''' MatchedSide(k) the part and side it is bonded to (999 for none). Sides run 0 to 8 because
    ''' FindMax and FindConnections loop to NumSides inclusive, and a hexagon uses sides 1 to 6.
    ''' </summary>
    Public Structure MosaicPiece
        Dim Center() As Single
        Dim Side() As Short
        Dim MatchedPart() As Short
        Dim MatchedSide() As Short
        Dim Angle As Single
        Dim Bonded As Boolean
        Dim Color As Short
        Dim Shape As Short
        Dim NumSides As Short
        Dim Value As Short
        Dim Name As String

        Public Sub Initialize()
            ReDim Center(2)
            ReDim Side(8)
            ReDim MatchedPart(8)
            ReDim MatchedSide(8)
        End Sub
    End Structure

    ''' <summary>
    ''' One practice problem as it is stored in Problems.dat. Each array is indexed by compound,
    ''' 0 to 4 for A to E. The arrays are fixed so that FileGet reads the records back.
    ''' </summary>
    Public Structure PracticeProblem
        <VBFixedArray(4)> Dim HNMR_Name() As String
        <VBFixedArray(4)> Dim CNMR_Name() As String
        <VBFixedArray(4)> Dim IR_Name() As String
        <VBFixedArray(4)> Dim MS_Name() As String
        <VBFixedArray(4)> Dim MolFormula() As String
        <VBFixedArray(4)> Dim Answer() As String
        Dim ReactionImage As String

        Public Sub Initialize()
            ReDim HNMR_Name(4)
            ReDim CNMR_Name(4)
            ReDim IR_Name(4)
            ReDim MS_Name(4)
            ReDim MolFormula(4)
            ReDim Answer(4)
        End Sub
    End Structure

    ' Slots 0 to 20 cover PartLimit 20, the most a licence allows.
    Public MosaicPart(20) As MosaicPiece
    Public Problem(100) As PracticeProblem
    ''' <summary>Column 0 holds the structure code or the neighbours found; column 1 their parents.</summary>
    Public StructureString(100, 1) As Integer
    Public WriteIndex As Integer
    ''' <summary>The part last picked up on the canvas.</summary>
    Public CurrentPart As Integer
    ''' <summary>The highest slot in use; -1 is an empty canvas.</summary>
    Public NumParts As Integer = -1
    ''' <summary>The highest slot the licence allows: 2 unlicensed, 20 licensed.</summary>
    Public PartLimit As Integer
    Public PartNum As Integer
    ''' <summary>The part EditFunctGrp is changing, -99 when none.</summary>
    Public EditPieceNum As Integer
    Public JustStarted As Boolean
    Public ViewStructureActive As Boolean
    ''' <summary>The text the message dialogs show, and the key GetKeyFromServer hands back.</summary>
    Public Strng As String
    ''' <summary>"Yes" or "No", as YesNoChoice was answered.</summary>
    Public YesNoAnswer As String
    Public sYourName As String

End Module
