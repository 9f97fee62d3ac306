' Runs the board of a drag-and-snap building game: MouseDown picks the nearest part, MouseMove
' drags it together with every part bonded to it, and MouseUp calls FindConnections to bond it to
' parts in range and PositionPart to set bonded parts edge to edge, after which Form1_Paint
' redraws each part from its shape, color, angle and side codes. All of these work on the
' MosaicPart array, where a negative side code marks a bonded side and MatchedPart and MatchedSide
' name the partner, 999 meaning none. StructureString and MoveSeveral carry the dragged group from
' MouseDown through MouseMove to MouseUp, and GetStructureCode_Click reuses StructureString with
' GetNext, FindMax and ReturnMaxPiece to write a dotted code of part values. The constructor loads
' the sound setting and two shuffled sound lists, and CheckLicense with its helpers sets PartLimit
' from registry values and a binary license file.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' The form is the board itself; its fields carry the drag state, the shuffled sound lists and the
''' group offsets that the mouse handlers hand on to each other between events.
''' </summary>
Public Class Form1

#Region " Default instance "
    ''' <summary>
    ''' Besides building the controls, the constructor registers the default instance, resets the
    ''' board to no parts, reads the sound setting from the registry, and builds shuffled lists of
    ''' good-*.wav and bad-*.wav names from the current directory, which MouseUp plays in turn.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' An instance built by DefInstance finds m_InitializingDefInstance set and becomes the
        ' default at once; any other instance becomes the default only when Form1 is the type
        ' holding the program's entry point, and only if no default exists yet.
        If FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                FormDefInstance = Me
            Else
                ' Any failure of the reflection lookup is swallowed, leaving FormDefInstance empty
                ' until DefInstance builds one.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType() Then
                        FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If

        ' The help window opens before InitializeComponent runs, so it appears before the board's
        ' own controls exist.
        HelpWindow.DefInstance.Show()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Double buffering with user painting done entirely in WM_PAINT makes each repaint render
        ' offscreen first, so the many separate fills in Form1_Paint show together while a part is
        ' dragged.
        Me.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        GetStructureCode.Visible = False
        PracticeProblems.Visible = True
        TextBox1.Visible = False
        ' The form is shown from the constructor, before the drag state is reset and before the
        ' sound lists are built.
        Me.Show()
        ' No part is held and the board is empty: NumParts = -1 makes every For 0 To NumParts loop
        ' in this class run zero times.
        ViewStructureActive = False
        Dragging = False
        JustStarted = True
        EditPieceNum = -99
        PartNum = 0
        NumParts = -1
        Dim i As Integer
        ' All 21 slots, 0 to 20, are reset; PartLimit, set in CheckLicense, never goes above 20 in
        ' this class.
        For i = 0 To 20
            MosaicPart(i).Initialize()
        Next

        Dim rkey As RegistryKey
        Dim Value As Object
        ' The key is opened read-only; when it is absent, or has no Sound value, the string False
        ' is used, which CBool turns into False, so sound starts off.
        rkey = Registry.LocalMachine.OpenSubKey("Software\ONSNPTBJD", False)
        If rkey Is Nothing Then
            Value = "False"
        Else
            Value = rkey.GetValue("Sound", "False")
        End If
        Dim Sound1 As Boolean
        Sound1 = CBool(Value)

        ' The check box then holds the setting; MouseUp and Button3_Click test PlaySound.Checked
        ' before playing any file.
        If Sound1 Then PlaySound.Checked = True Else PlaySound.Checked = False

        Dim Temp1 As String
        Dim Count, NumToPick, PickedNumber As Integer

        ' Randomize with no argument seeds Rnd from the system timer, so each run shuffles the two
        ' lists into a different order.
        Randomize()
        Temp1 = CurDir()

        ' FilesString is 1-based scratch space for up to 100 names returned by Dir, used first for
        ' the good sounds and then again for the bad ones once the good list has been shuffled out
        ' of it.
        Dim FilesString(100) As String

        Try
            ' Dir with a pattern returns the first matching name and makes later Dir() calls
            ' continue the same listing; if this first call throws, the good list is left empty
            ' and control jumps to Here, past the shuffle.
            FilesString(1) = Dir(Temp1 & "\good-*.wav")
            GoodSounds(1) = ""
        Catch
            NumGoodSounds = 0

            GoTo Here
        End Try
        Count = 1
        ' The loop ends in the Catch: NumGoodSounds = Count - 2 counts the names when the failing
        ' Dir() call comes two places past the last name, one past the empty string that ends the
        ' listing. With three files, indices 1 to 3 hold names, index 4 holds the empty string,
        ' the call at Count 5 fails, and 5 - 2 = 3.
        Try
            Do
                Count = Count + 1
                FilesString(Count) = Dir()
                ' The empty entries written to GoodSounds here are placeholders; the shuffle below
                ' overwrites indices 0 to NumGoodSounds - 1.
                GoodSounds(Count) = ""

            Loop While Count < 100
        Catch
            NumGoodSounds = Count - 2
        End Try
        Count = 0
        NumToPick = NumGoodSounds

        ' Draws without replacement: a random slot from 1 to NumToPick goes to the next GoodSounds
        ' entry, starting at index 0, and the last remaining name moves into that slot so no name
        ' is drawn twice. With NumToPick 3 and Rnd 0.5, Int(3 * 0.5 + 1) = 2, so GoodSounds(0)
        ' takes FilesString(2) and FilesString(3) moves into slot 2.
        Do
            PickedNumber = CInt(Int(NumToPick * Rnd() + 1))
            GoodSounds(Count) = FilesString(PickedNumber)
            FilesString(PickedNumber) = FilesString(NumToPick)
            NumToPick = NumToPick - 1
            Count = Count + 1
        Loop While Count < NumGoodSounds
' Reached straight from the Catch when the first good-sound lookup fails, so the bad-sound list is
' still attempted.
Here:


        ' The same enumeration for bad-*.wav; if this first call throws, the constructor returns
        ' at once, before BadSoundNumber, GoodSoundNumber and StartedProblems are set at its end.
        Try
            FilesString(1) = Dir(Temp1 & "\bad-*.wav")
            BadSounds(1) = ""
        Catch
            NumBadSounds = 0
            Exit Sub
        End Try
        Count = 1
        Try
            Do
                Count = Count + 1
                FilesString(Count) = Dir()
                BadSounds(Count) = ""
            Loop While Count < 100

        Catch
            ' As for the good list, Count - 2 is the number of names found before the failing
            ' call.
            NumBadSounds = Count - 2
        End Try

        Count = 0
        NumToPick = NumBadSounds

        ' Same draw-without-replacement shuffle, filling BadSounds from index 0 with every name
        ' found.
        Do
            PickedNumber = CInt(Int(NumToPick * Rnd() + 1))
            BadSounds(Count) = FilesString(PickedNumber)
            FilesString(PickedNumber) = FilesString(NumToPick)
            NumToPick = NumToPick - 1
            Count = Count + 1
        Loop While Count < NumBadSounds

        ' Both lists start at their first shuffled entry; MouseUp advances each index after
        ' playing and wraps it to 0 at NumGoodSounds or NumBadSounds.
        BadSoundNumber = 0
        GoodSoundNumber = 0
        StartedProblems = False

    End Sub 'New

    ''' <summary>
    ''' Hands out the shared form, building a new one when none exists or the stored one has been
    ''' disposed; the flag raised around New is what lets the constructor store itself in
    ''' FormDefInstance.
    ''' </summary>
    Public Shared Property DefInstance() As Form1
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New Form1()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As Form1)
            FormDefInstance = Value
        End Set
    End Property
    ''' <summary>
    ''' The one default Form1 handed out by DefInstance; the constructor may also fill it.
    ''' </summary>
    Private Shared FormDefInstance As Form1
    Private Shared m_InitializingDefInstance As Boolean
#End Region

    ''' <summary>
    ''' GoodSounds and BadSounds hold shuffled file names from index 0; NumGoodSounds and
    ''' NumBadSounds are their lengths, and GoodSoundNumber and BadSoundNumber the next index
    ''' MouseUp plays.
    ''' </summary>
    Dim GoodSounds(100), BadSounds(100) As String, NumGoodSounds, GoodSoundNumber As Integer
    Dim NumBadSounds, BadSoundNumber As Integer
    ''' <summary>
    ''' AnyGoodMatch and GotClose describe one drop: FindConnections sets them and MouseUp reads
    ''' them to choose between the good and the bad sound.
    ''' </summary>
    Dim StartedProblems, AnyGoodMatch, GotClose As Boolean
    ''' <summary>
    ''' Row 0, column 0 counts the parts that move with the dragged one; rows 1 onward hold a part
    ''' index and its x and y offsets from the dragged part's centre, written by RememberNeighbors
    ''' and read by MouseMove and FindConnections. Rows go up to 40.
    ''' </summary>
    Dim MoveSeveral(40, 2) As Single
    ''' <summary>
    ''' StartX and StartY hold the press point in MouseDown, but Form1_Paint reuses them as the
    ''' centre of each part it draws, so after a paint they hold the last part's centre.
    ''' </summary>
    Dim StartX, StartY As Integer
    ''' <summary>
    ''' True only between a MouseDown that picked a part and the following release; FindConnections
    ''' does nothing while it is False.
    ''' </summary>
    Dim Dragging As Boolean
    Dim RcDraw As Rectangle

    ' Event handler for MouseDown.
    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Save the starting point.
        StartX = e.X
        StartY = e.Y
        Dim Distance, ClosestDistance As Double
        Dim Count, Count2 As Integer
        Dim Part1, Side1 As Short
        Dim OtherBonds As Boolean
        ' The part whose centre is nearest the press, within 75 pixels, becomes CurrentPart: with
        ' centres 40 and 60 pixels away, the one at 40 wins. A press more than 75 pixels from
        ' every centre changes neither CurrentPart nor Dragging.
        ClosestDistance = 999999
        For Count = 0 To NumParts
            Distance = Math.Sqrt(Math.Pow(StartX - MosaicPart(Count).Center(1), 2) + Math.Pow(StartY - MosaicPart(Count).Center(2), 2))
            If Distance < 75 And Distance < ClosestDistance Then
                CurrentPart = Count
                ClosestDistance = Distance
            End If
        Next
        ' Only a hit starts a drag; the group setup and the redraw below depend on it.
        If ClosestDistance < 75 Then
            Dragging = True
            ' Clears rows 0 up to the previous group count so that a detach, which does not
            ' rebuild the group, leaves no part to move along; the For bound is read once, before
            ' row 0 itself is zeroed.
            For Count = 0 To MoveSeveral(0, 0)
                MoveSeveral(Count, 0) = 0
                MoveSeveral(Count, 1) = 0
                MoveSeveral(Count, 2) = 0
            Next
            ' Shift alone, or the right button, detaches the part instead of dragging its group:
            ' each bonded side, marked by a negative code, is made positive on both parts and both
            ' links set to 999.
            If System.Windows.Forms.Control.ModifierKeys = Keys.Shift Or e.Button = MouseButtons.Right Then
                For Count = 0 To MosaicPart(CurrentPart).NumSides
                    If MosaicPart(CurrentPart).Side(Count) < 0 Then
                        Part1 = MosaicPart(CurrentPart).MatchedPart(Count)
                        Side1 = MosaicPart(CurrentPart).MatchedSide(Count)
                        MosaicPart(Part1).MatchedPart(Side1) = CShort(999)
                        MosaicPart(Part1).Side(Side1) = Math.Abs(MosaicPart(Part1).Side(Side1))
                        MosaicPart(CurrentPart).MatchedPart(Count) = CShort(999)
                        MosaicPart(CurrentPart).Side(Count) = Math.Abs(MosaicPart(CurrentPart).Side(Count))
                        OtherBonds = False
                        ' Only after this bond is gone is the partner scanned for other negative
                        ' sides; a partner with none left is marked unbonded and drawn unrotated.
                        For Count2 = 0 To MosaicPart(Part1).NumSides
                            If MosaicPart(Part1).Side(Count2) < 0 Then
                                OtherBonds = True
                                Exit For
                            End If
                        Next
                        If OtherBonds = False Then
                            MosaicPart(Part1).Bonded = False
                            MosaicPart(Part1).Angle = 0
                        End If
                    End If
                Next
                ' The detached part is likewise unbonded and its Angle reset, so it is drawn
                ' unrotated from the next paint.
                MosaicPart(CurrentPart).Angle = 0
                MosaicPart(CurrentPart).Bonded = False
            Else
                ' Otherwise the whole bonded group is collected so MouseMove carries it and
                ' MouseUp can snap it back around the dropped part.
                RememberNeighbors(CShort(CurrentPart))
            End If
            Me.Invalidate(RcDraw)
        End If
    End Sub
    ''' <summary>
    ''' On release the dropped part is bonded first, then each remembered group member is re-snapped
    ''' to the part it was reached from, in the order RememberNeighbors found them, so every member
    ''' is placed after its parent has been.
    ''' </summary>
    Private Sub Form1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim Count, Count2, Count3 As Integer
        ' PartNum here is a local that shadows any outer PartNum, so this handler never changes
        ' the board's part counter.
        Dim Side1, PartNum, SideNum As Integer
        Dim c As String
        Dim snd As Sound

        ' A right-button release opens the group editor instead of bonding; a right press on a
        ' part already detached it in MouseDown, and Dragging is cleared here because
        ' FindConnections, which would clear it, is skipped.
        If e.Button = MouseButtons.Right Then

            EditFunctGrp.DefInstance.Show()
            Dragging = False

            If YesNoAnswer = "false" Then
                Me.Invalidate(RcDraw)
            End If
        Else
            FindConnections()
        End If
        ' For group row Count, Count2 is the member and PartNum the part it was reached from; the
        ' loop finds the side of PartNum whose link is Count2, reads the member's side from
        ' MatchedSide, and PositionPart then moves Count2 against PartNum.
        For Count = 1 To StructureString(0, 0)
            Count2 = StructureString(Count, 0)
            PartNum = StructureString(Count, 1)
            For Count3 = 0 To MosaicPart(PartNum).NumSides
                If MosaicPart(PartNum).MatchedPart(Count3) = Count2 Then
                    SideNum = Count3
                    Exit For
                End If
            Next
            Side1 = MosaicPart(PartNum).MatchedSide(SideNum)

            PositionPart(Count2, Side1, PartNum, SideNum)

        Next
        Me.Invalidate(RcDraw)
        ' Row 0 is reset so a later release that did not follow a group drag, such as a detach,
        ' re-snaps nothing.
        StructureString(0, 0) = 0
        snd = New Sound
        ' A new bond plays the next good sound; a near miss, with a part in range but no bond,
        ' plays the next bad sound. Each index wraps to 0 at its list's length, so with three good
        ' sounds the indices run 0, 1, 2, 0.
        If AnyGoodMatch And PlaySound.Checked Then

            c = CurDir() & "\" & GoodSounds(GoodSoundNumber)
            snd.PlaySoundFile(c)
            GoodSoundNumber = GoodSoundNumber + 1
            If GoodSoundNumber >= NumGoodSounds Then GoodSoundNumber = 0
        ElseIf GotClose And PlaySound.Checked Then
            c = CurDir() & "\" & BadSounds(BadSoundNumber)
            snd.PlaySoundFile(c)
            BadSoundNumber = BadSoundNumber + 1
            If BadSoundNumber >= NumBadSounds Then BadSoundNumber = 0
        End If
        ' The structure window is refreshed only while ViewStructureActive is set, so it picks up
        ' the bonds just made.
        If ViewStructureActive Then ViewStructure.DefInstance.Refresh()
    End Sub
    ''' <summary>
    ''' Tries to bond the dropped CurrentPart to every other part in range, at most one side pair
    ''' per part, in three searches: re-forming a link both parts already record, matching the code
    ''' the dropped part's color can fill against the target's sides, and, for Color 3 targets,
    ''' pairing sides coded 2 or 9. Each new bond is then rearranged for Shape 2 parts and placed
    ''' with PositionPart.
    ''' </summary>
    Private Sub FindConnections()
        Dim Side1, bondcol, AltBondColor, PartLoop2, Count As Integer
        Dim Count5, tempside, tempbond1, tempbond2, tempangle1 As Integer
        Dim FirstBond, BetterFit As Boolean
        Dim GrpSide, PartLoop As Integer
        Dim Connection As Boolean
        Dim Count1, Count3, tempside2, matchbond1, matchbond2, tempangle3 As Integer
        Dim GoodSideMatch As Boolean
        Dim tempangle2, CurSide, temppart, PartSide As Integer
        Dim SkipPart As Boolean
        Dim change, TempSide1 As Integer
        AnyGoodMatch = False
        GotClose = False
        ' A release where MouseDown picked up no part bonds nothing and plays no sound.
        If Dragging = False Then Exit Sub
        Dragging = False
        ' BetterFit records whether the dropped part has any side coded 2 or 9, stopping at the
        ' first; only then is the third search tried.
        BetterFit = False
        For PartLoop = 0 To MosaicPart(CurrentPart).NumSides
            If MosaicPart(CurrentPart).Side(PartLoop) = 2 Or MosaicPart(CurrentPart).Side(PartLoop) = 9 Then
                GrpSide = PartLoop
                BetterFit = True
                Exit For
            End If
        Next
        PartLoop = 0
        ' FirstBond stays True until the first bond of this drop. That first bond moves the
        ' dropped part onto its partner; later bonds move the partner onto the dropped part
        ' instead. The 5 degree alignment test in the second and third searches also applies
        ' only once FirstBond is False.
        FirstBond = True
        Do
            SkipPart = False
            ' Every other part is tried once, except the dropped part and the members moving with
            ' it in MoveSeveral, which MouseUp re-snaps separately.
            If PartLoop = CurrentPart Then SkipPart = True
            For Count1 = 1 To MoveSeveral(0, 0)
                If MoveSeveral(Count1, 0) = PartLoop Then SkipPart = True
            Next
            GoodSideMatch = False
            ' bondcol is the side code on the other part that the dropped part's color can fill:
            ' Color 0 fills 5, 1 fills 3, 2 fills 4 and 3 fills 2. Form1_Paint draws those codes
            ' as the CH, CH3, CH2 and Funct Grp tabs.
            If MosaicPart(CurrentPart).Color = 0 Then bondcol = 5
            If MosaicPart(CurrentPart).Color = 1 Then bondcol = 3
            If MosaicPart(CurrentPart).Color = 2 Then bondcol = 4
            If MosaicPart(CurrentPart).Color = 3 Then bondcol = 2
            If SkipPart = False Then
                Connection = False
                ' The range depends on shape because Shape 3 is the large hexagon: two other
                ' shapes bond within 85 pixels centre to centre, two hexagons within 160 and a
                ' mixed pair within 120. Being in range sets GotClose even if no bond follows.
                If MosaicPart(CurrentPart).Shape <> 3 And MosaicPart(PartLoop).Shape <> 3 Then
                    If Math.Sqrt(Math.Pow(MosaicPart(CurrentPart).Center(1) - MosaicPart(PartLoop).Center(1), 2) + Math.Pow(MosaicPart(CurrentPart).Center(2) - MosaicPart(PartLoop).Center(2), 2)) < 85 Then Connection = True
                ElseIf MosaicPart(CurrentPart).Shape = 3 And MosaicPart(PartLoop).Shape = 3 Then
                    If Math.Sqrt(Math.Pow(MosaicPart(CurrentPart).Center(1) - MosaicPart(PartLoop).Center(1), 2) + Math.Pow(MosaicPart(CurrentPart).Center(2) - MosaicPart(PartLoop).Center(2), 2)) < 160 Then Connection = True
                ElseIf Math.Sqrt(Math.Pow(MosaicPart(CurrentPart).Center(1) - MosaicPart(PartLoop).Center(1), 2) + Math.Pow(MosaicPart(CurrentPart).Center(2) - MosaicPart(PartLoop).Center(2), 2)) < 120 Then
                    Connection = True
                End If
                If Connection Then
                    GotClose = True
                    PartLoop2 = PartLoop
                    ' First search: a target side already linked to CurrentPart, with both parts'
                    ' MatchedPart and MatchedSide entries agreeing, is bonded again unless either
                    ' side is code 1. GoodSideMatch starts False, so this happens only when both
                    ' parts are already Bonded and the sides pass the alignment test.
                    For Count = 0 To MosaicPart(PartLoop2).NumSides - 1

                        If MosaicPart(PartLoop2).MatchedPart(Count) = CurrentPart Then
                            TempSide1 = MosaicPart(PartLoop2).MatchedSide(Count)

                            If MosaicPart(CurrentPart).MatchedPart(TempSide1) = PartLoop2 AndAlso MosaicPart(PartLoop2).MatchedSide(Count) = TempSide1 AndAlso MosaicPart(CurrentPart).MatchedSide(TempSide1) = Count Then
                                tempside2 = MosaicPart(PartLoop2).Side(Count)
                                tempside = MosaicPart(CurrentPart).Side(TempSide1)
                                If tempside2 <> 1 And tempside <> 1 Then
                                    If MosaicPart(CurrentPart).Bonded = True And MosaicPart(PartLoop2).Bonded Then
                                        ' Using the side directions described at PositionPart, the
                                        ' sides face each other when their directions differ by
                                        ' 180, so the normalized remainder must lie from 0 to 5. A
                                        ' square at Angle 90 on side 1 faces 0, a square at Angle
                                        ' 0 on side 2 faces 180, and 0 - 180 - 180 = -360
                                        ' normalizes to 0, a match. The temp angles are Integers,
                                        ' so each is rounded to a whole degree.
                                        tempangle1 = Me.NormalizeAngle(MosaicPart(CurrentPart).Angle - (TempSide1) * (360 / MosaicPart(CurrentPart).NumSides))
                                        tempangle3 = Me.NormalizeAngle(MosaicPart(PartLoop2).Angle - (Count) * (360 / MosaicPart(PartLoop2).NumSides))

                                        tempangle3 = Me.NormalizeAngle(tempangle1 - tempangle3 - 180)
                                        If tempangle3 > 5 Then
                                            GoodSideMatch = False
                                        Else
                                            GoodSideMatch = True
                                        End If
                                    End If
                                    If GoodSideMatch = True Then
                                        Side1 = TempSide1
                                        ' A bond is stored in four places: negative codes on both
                                        ' sides and links on both parts. RememberNeighbors,
                                        ' FindMax and the first search here all rely on these
                                        ' halves agreeing.
                                        MosaicPart(PartLoop2).Side(Count) = -Math.Abs(MosaicPart(PartLoop2).Side(Count))
                                        MosaicPart(CurrentPart).Side(Side1) = -Math.Abs(MosaicPart(CurrentPart).Side(Side1))
                                        MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                                        MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                                        MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                                        MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                                        AnyGoodMatch = True
                                        ' Skips the other two searches, leaving PartLoop2, Count
                                        ' and Side1 naming the bonded sides for the code at
                                        ' ExitDo.
                                        GoTo ExitDo
                                    End If
                                End If
                            End If
                        End If
                    Next


                    ' Second search, over every side Count1 of the target, 0 through NumSides,
                    ' that carries bondcol, or 8 or 9 when bondcol is 2. The snapshots of sides 0
                    ' to 2 taken here feed the acceptance rules below.
                    tempside = MosaicPart(CurrentPart).Side(0)
                    tempbond1 = MosaicPart(CurrentPart).Side(1)
                    tempbond2 = MosaicPart(CurrentPart).Side(2)
                    tempside2 = MosaicPart(PartLoop).Side(0)
                    matchbond1 = MosaicPart(PartLoop).Side(1)
                    matchbond2 = MosaicPart(PartLoop).Side(2)
                    Count1 = 0
                    Do
                        If bondcol = MosaicPart(PartLoop).Side(Count1) Or (bondcol = 2 And MosaicPart(PartLoop).Side(Count1) = 8) Or (bondcol = 2 And MosaicPart(PartLoop).Side(Count1) = 9) Then
                            Count3 = 0
                            ' AltBondColor is the code the dropped part must show in return,
                            ' mapped from the target's color as bondcol is. When the dropped part
                            ' is Color 3, a Shape 2 dropped part answers with 2 and any other with
                            ' 8; a target side coded 9 asks for 9 and, through Count5, also
                            ' accepts 8, Count5 being 99 otherwise.
                            If 0 = MosaicPart(PartLoop).Color Then AltBondColor = 5
                            If 1 = MosaicPart(PartLoop).Color Then AltBondColor = 3
                            If 2 = MosaicPart(PartLoop).Color Then AltBondColor = 4
                            Count5 = 99
                            If 2 = bondcol And MosaicPart(CurrentPart).Shape = 2 Then ' only change bond color if new piece is a ring
                                AltBondColor = 2
                            ElseIf 2 = bondcol And MosaicPart(CurrentPart).Shape <> 2 Then
                                AltBondColor = 8
                            End If
                            If MosaicPart(PartLoop).Side(Count1) = 9 Then
                                AltBondColor = 9
                                Count5 = 8
                            End If
                            PartSide = Count1
                            temppart = PartLoop
                            CurSide = Count3
                            ' Scans the dropped part's sides from 0 to NumSides - 1 for the
                            ' answering code and stops at the first pair the rules accept.
                            Do
                                If AltBondColor = MosaicPart(CurrentPart).Side(Count3) Or Count5 = MosaicPart(CurrentPart).Side(Count3) Then
                                    ' When exactly one part is Shape 2, a nonzero side index on
                                    ' that part passes, and its side 0 passes only when its side 1
                                    ' or 2 snapshot holds a tab code, 2 to 5 for the dropped part
                                    ' or 2, 4 or 5 for the target. When both are Shape 2 the
                                    ' result depends on both colors and on whether the target's
                                    ' side 0 is already bonded.
                                    If MosaicPart(CurrentPart).Shape = 2 And MosaicPart(temppart).Shape <> 2 Then
                                        If CurSide > 0 Or (CurSide = 0 And (tempbond1 = 2 Or tempbond1 = 4 Or tempbond1 = 5 Or tempbond1 = 3 Or (tempbond2 = 2 Or tempbond2 = 4 Or tempbond2 = 5 Or tempbond2 = 3))) Then GoodSideMatch = True
                                    ElseIf MosaicPart(CurrentPart).Shape <> 2 And MosaicPart(temppart).Shape = 2 Then
                                        If PartSide > 0 Or (PartSide = 0 And (matchbond1 = 2 Or matchbond1 = 4 Or matchbond1 = 5 Or (matchbond2 = 2 Or matchbond2 = 4 Or matchbond2 = 5))) Then GoodSideMatch = True
                                    ElseIf MosaicPart(CurrentPart).Shape = 2 And MosaicPart(temppart).Shape = 2 Then
                                        ' For two Color 0 Shape 2 parts: side 0 with side 0 pairs,
                                        ' as does the target's side 0 with the dropped part's side
                                        ' 1 or 2; the dropped part's side 0 with the target's side
                                        ' 1 or 2 pairs when the target's side 0 is free or the
                                        ' dropped part's side 1 or 2 holds 2, 4 or 5; two nonzero
                                        ' sides pair only while the target's side 0 is free.
                                        If MosaicPart(CurrentPart).Color = 0 And MosaicPart(temppart).Color = 0 Then
                                            If CurSide = 0 And PartSide = 0 Then
                                                GoodSideMatch = True
                                            ElseIf CurSide = 0 And (PartSide = 1 Or PartSide = 2) Then
                                                If MosaicPart(temppart).Side(0) > 0 Then
                                                    GoodSideMatch = True
                                                ElseIf MosaicPart(CurrentPart).Side(1) = 2 Or MosaicPart(CurrentPart).Side(1) = 5 Or MosaicPart(CurrentPart).Side(1) = 4 Then
                                                    GoodSideMatch = True
                                                ElseIf MosaicPart(CurrentPart).Side(2) = 2 Or MosaicPart(CurrentPart).Side(2) = 5 Or MosaicPart(CurrentPart).Side(2) = 4 Then
                                                    GoodSideMatch = True
                                                ElseIf MosaicPart(CurrentPart).Side(2) = 3 Or MosaicPart(CurrentPart).Side(1) = 3 Or MosaicPart(CurrentPart).Side(2) < 0 Or MosaicPart(CurrentPart).Side(1) < 0 Then
                                                    GoodSideMatch = False
                                                ElseIf MosaicPart(temppart).Side(0) < 0 Then
                                                    If MosaicPart(CurrentPart).Side(CurSide) = 5 Or MosaicPart(CurrentPart).Side(CurSide) = 9 Then
                                                        GoodSideMatch = True
                                                    Else
                                                        GoodSideMatch = False
                                                    End If
                                                End If
                                            ElseIf PartSide = 0 And (CurSide = 1 Or CurSide = 2) Then
                                                GoodSideMatch = True
                                            ElseIf PartSide <> 0 And CurSide <> 0 And MosaicPart(temppart).Side(0) > 0 Then
                                                GoodSideMatch = True
                                            Else
                                                GoodSideMatch = False
                                            End If
                                        ElseIf MosaicPart(CurrentPart).Color = 2 And MosaicPart(temppart).Color = 0 And (MosaicPart(temppart).Side(0) = -5 Or MosaicPart(temppart).Side(0) = -9) Then
                                            GoodSideMatch = False
                                        ElseIf MosaicPart(CurrentPart).Color = 2 And MosaicPart(temppart).Color = 0 And (MosaicPart(temppart).Side(0) = 5 Or MosaicPart(temppart).Side(0) = 9) Then
                                            GoodSideMatch = True
                                        ElseIf MosaicPart(CurrentPart).Color = 2 And MosaicPart(temppart).Color = 0 And (CurSide = 0 And PartSide = 0) Then
                                            GoodSideMatch = True
                                        ElseIf MosaicPart(CurrentPart).Color = 0 And MosaicPart(temppart).Color = 2 And MosaicPart(CurrentPart).Side(0) <> -4 Then
                                            GoodSideMatch = True
                                        ElseIf MosaicPart(CurrentPart).Color = 0 And MosaicPart(temppart).Color = 3 Then
                                            GoodSideMatch = True
                                        ElseIf MosaicPart(CurrentPart).Color = 3 Then
                                            If CurSide = 0 And PartSide = 0 And tempside2 > 0 Then
                                                GoodSideMatch = True
                                            ElseIf (CurSide = 0 And matchbond1 = 2) Or matchbond2 = 2 Then
                                                GoodSideMatch = True
                                            ElseIf CurSide > 0 And PartSide = 0 Then
                                                If matchbond1 = 2 Or matchbond1 = 4 Or matchbond1 = 5 Or (matchbond2 = 2 Or matchbond2 = 4 Or matchbond2 = 5) Then GoodSideMatch = True
                                            ElseIf CurSide > 0 And PartSide > 0 Then
                                                GoodSideMatch = True
                                            End If
                                        End If
                                    Else
                                        ' Two parts neither of which is Shape 2 match on any
                                        ' answering code.
                                        GoodSideMatch = True
                                    End If
                                    If GoodSideMatch = True And MosaicPart(CurrentPart).Bonded = True And MosaicPart(PartLoop2).Bonded = True And FirstBond = False Then
                                        ' Same alignment test as in the first search, here with
                                        ' the candidate sides Count3 and PartSide.
                                        tempangle1 = Me.NormalizeAngle(MosaicPart(CurrentPart).Angle - (Count3) * (360 / MosaicPart(CurrentPart).NumSides))
                                        tempangle2 = Me.NormalizeAngle(MosaicPart(PartLoop).Angle - (PartSide) * (360 / MosaicPart(PartLoop).NumSides))
                                        tempangle3 = Me.NormalizeAngle(tempangle1 - tempangle2 - 180)
                                        If tempangle3 > 5 Then
                                            GoodSideMatch = False
                                        Else
                                            GoodSideMatch = True
                                        End If
                                    End If
                                    ' The bond is recorded as in the first search; GoodSideMatch
                                    ' now ends both scan loops, so this target gains at most one
                                    ' new bond from this drop.
                                    If GoodSideMatch = True Then
                                        PartLoop2 = PartLoop
                                        Count = Count1
                                        Side1 = Count3
                                        MosaicPart(PartLoop2).Side(Count) = -Math.Abs(MosaicPart(PartLoop2).Side(Count))
                                        MosaicPart(CurrentPart).Side(Side1) = -Math.Abs(MosaicPart(CurrentPart).Side(Side1))
                                        MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                                        MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                                        MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                                        MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                                        AnyGoodMatch = True
                                    End If
                                End If
                                Count3 = Count3 + 1
                            Loop While Count3 < MosaicPart(CurrentPart).NumSides And GoodSideMatch = False
                        End If
                        Count1 = Count1 + 1
                    Loop While Count1 <= MosaicPart(PartLoop).NumSides And GoodSideMatch = False
                    ' Third search, tried only for a Color 3 target when nothing has matched yet
                    ' and the dropped part has a side coded 2 or 9: each such side of the dropped
                    ' part is paired with a target side coded 2, 8 or 9. Here Count1 indexes the
                    ' dropped part and Count3 the target, the reverse of the second search.
                    Count1 = 0
                    ' swap bonds to get a potential match
                    tempside = MosaicPart(CurrentPart).Side(0)
                    tempbond1 = MosaicPart(CurrentPart).Side(1)
                    tempbond2 = MosaicPart(CurrentPart).Side(2)
                    tempside2 = MosaicPart(PartLoop).Side(0)
                    matchbond1 = MosaicPart(PartLoop).Side(1)
                    matchbond2 = MosaicPart(PartLoop).Side(2)

                    If MosaicPart(PartLoop).Color = 3 And GoodSideMatch = False And BetterFit = True Then
                        Do
                            If MosaicPart(CurrentPart).Side(Count1) = 2 Or MosaicPart(CurrentPart).Side(Count1) = 9 Then
                                Count3 = 0
                                Do
                                    If 2 = MosaicPart(PartLoop).Side(Count3) Or 9 = MosaicPart(PartLoop).Side(Count3) Or 8 = MosaicPart(PartLoop).Side(Count3) Then
                                        If MosaicPart(CurrentPart).Shape = 2 Then
                                            ' if current piece has a group attached already and the current match to piece has a phenyl then
                                            If MosaicPart(PartLoop).Shape = 2 And MosaicPart(CurrentPart).Color = 0 And MosaicPart(PartLoop).Color = 3 Then
                                                ' The empty branches refuse the pair: a target side
                                                ' 0 already bonded, or the dropped part's side 0
                                                ' against a nonzero target side while its side 1 or
                                                ' 2 is bonded or coded 3.
                                                If Count3 = 0 And MosaicPart(PartLoop).Side(0) < 0 Then
                                                ElseIf Count1 = 0 And Count3 <> 0 And (tempbond1 < 0 Or tempbond1 = 3 Or (tempbond2 < 0 Or tempbond2 = 3)) Then
                                                Else
                                                    GoodSideMatch = True
                                                End If
                                            ElseIf MosaicPart(PartLoop).Shape = 2 And MosaicPart(CurrentPart).Color = 2 And MosaicPart(PartLoop).Color = 3 Then
                                                ' A Color 2 dropped part pairs with a Shape 2 Color
                                                ' 3 target only through its own side 0 and only
                                                ' while the target's side 0 is 9.
                                                If Count1 = 0 And MosaicPart(PartLoop).Side(0) = 9 Then
                                                    GoodSideMatch = True
                                                End If
                                            ElseIf MosaicPart(PartLoop).NumSides = 4 Or MosaicPart(PartLoop).NumSides = 6 Then
                                                If Count1 > 0 Then
                                                    GoodSideMatch = True
                                                ElseIf Count1 = 0 And (tempbond1 = 2 Or tempbond1 = 4 Or tempbond1 = 5 Or (tempbond2 = 2 Or tempbond2 = 4 Or tempbond2 = 5)) Then
                                                    GoodSideMatch = True
                                                End If
                                            ElseIf MosaicPart(PartLoop).Shape = 4 And MosaicPart(CurrentPart).Color = 0 And MosaicPart(PartLoop).Color = 3 Then
                                                If Count1 > 0 Then
                                                    GoodSideMatch = True
                                                ElseIf Count1 = 0 And (tempbond1 = 2 Or tempbond1 = 4 Or tempbond1 = 5 Or (tempbond2 = 2 Or tempbond2 = 4 Or tempbond2 = 5)) Then
                                                    GoodSideMatch = True
                                                Else
                                                    GoodSideMatch = False
                                                End If
                                            End If
                                        ElseIf MosaicPart(PartLoop).Shape = 2 Then
                                            ' if current piece does NOT have a group already and the current match to piece does then
                                            If MosaicPart(PartLoop).Shape = 2 And MosaicPart(PartLoop).Color = 3 Then
                                                If Count3 <> 0 And (matchbond1 = 2 Or matchbond2 = 2) Then GoodSideMatch = True
                                            End If
                                        ElseIf MosaicPart(PartLoop).Shape <> 2 Then
                                            ' if current piece and current match to piece are not rings then
                                            GoodSideMatch = True
                                        End If
                                        ' Same 5 degree alignment test, with Side1 from Count1 on
                                        ' the dropped part and Count from Count3 on the target.
                                        If GoodSideMatch = True And MosaicPart(CurrentPart).Bonded = True And MosaicPart(PartLoop2).Bonded = True And FirstBond = False Then
                                            PartLoop2 = PartLoop
                                            Count = Count3
                                            Side1 = Count1
                                            tempangle1 = Me.NormalizeAngle(MosaicPart(CurrentPart).Angle - (Side1) * (360 / MosaicPart(CurrentPart).NumSides))
                                            tempangle2 = Me.NormalizeAngle(MosaicPart(PartLoop).Angle - (Count) * (360 / MosaicPart(PartLoop).NumSides))
                                            tempangle3 = Me.NormalizeAngle(tempangle1 - tempangle2 - 180)
                                            If tempangle3 > 5 Then
                                                GoodSideMatch = False
                                            Else
                                                GoodSideMatch = True
                                            End If
                                        End If
                                        If GoodSideMatch = True Then
                                            PartLoop2 = PartLoop
                                            Count = Count3
                                            Side1 = Count1
                                            MosaicPart(PartLoop2).Side(Count) = -Math.Abs(MosaicPart(PartLoop2).Side(Count))
                                            MosaicPart(CurrentPart).Side(Side1) = -Math.Abs(MosaicPart(CurrentPart).Side(Side1))
                                            MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                                            MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                                            MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                                            MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                                            AnyGoodMatch = True
                                        End If
                                    End If
                                    Count3 = Count3 + 1
                                Loop While Count3 < MosaicPart(PartLoop).NumSides And GoodSideMatch = False
                            End If
                            Count1 = Count1 + 1
                        Loop While Count1 <= MosaicPart(CurrentPart).NumSides And GoodSideMatch = False
                    End If
                End If
            End If
' All three searches meet here; when GoodSideMatch is True, side Count of PartLoop2 and side Side1
' of CurrentPart have just been bonded, and both parts are marked Bonded before any rearranging.
ExitDo:
            If GoodSideMatch Then
                MosaicPart(CurrentPart).Bonded = True

                MosaicPart(PartLoop2).Bonded = True
                ' For two Color 0 Shape 2 parts, a bond between side 0 of one and side 1 or 2 of
                ' the other is moved by swapping side codes and links between slot 0 and the other
                ' slot, then rewriting both parts' links; Count and Side1 follow the move, so
                ' PositionPart places the parts by the slots that end up bonded.
                If MosaicPart(CurrentPart).Shape = 2 And MosaicPart(PartLoop2).Shape = 2 Then
                    If MosaicPart(CurrentPart).Color = 0 And MosaicPart(PartLoop2).Color = 0 Then
                        If Side1 <> 0 Or Count <> 0 Then
                            If Side1 = 0 And (Count = 1 Or Count = 2) Then
                                ' If the target's side 0 is still free, the bond moves there: its
                                ' old code goes to the slot that held the bond, side 0 becomes -5,
                                ' and Count becomes 0, giving a side 0 to side 0 bond.
                                If MosaicPart(PartLoop2).Side(0) > 0 Then
                                    change = MosaicPart(PartLoop2).MatchedPart(0)
                                    MosaicPart(PartLoop2).MatchedPart(0) = MosaicPart(PartLoop2).MatchedPart(Count)
                                    MosaicPart(PartLoop2).MatchedPart(Count) = CShort(change)
                                    change = MosaicPart(PartLoop2).Side(0)
                                    MosaicPart(PartLoop2).Side(0) = -5
                                    MosaicPart(PartLoop2).Side(Count) = CShort(Math.Abs(change))
                                    Count = 0
                                    MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                                    MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                                    MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                                    MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                                ElseIf MosaicPart(CurrentPart).Side(1) = 2 Or MosaicPart(CurrentPart).Side(1) = 5 Or MosaicPart(CurrentPart).Side(1) = 4 Then
                                    change = MosaicPart(CurrentPart).MatchedPart(0)
                                    MosaicPart(CurrentPart).MatchedPart(0) = Math.Abs(MosaicPart(CurrentPart).MatchedPart(1))
                                    MosaicPart(CurrentPart).MatchedPart(1) = CShort(change)
                                    change = MosaicPart(CurrentPart).Side(0)
                                    MosaicPart(CurrentPart).Side(0) = Math.Abs(MosaicPart(CurrentPart).Side(1))
                                    MosaicPart(CurrentPart).Side(1) = CShort(change)
                                    Side1 = 1
                                    MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                                    MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                                    MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                                    MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                                ElseIf MosaicPart(CurrentPart).Side(2) = 2 Or MosaicPart(CurrentPart).Side(2) = 5 Or MosaicPart(CurrentPart).Side(2) = 4 Then
                                    change = MosaicPart(CurrentPart).MatchedPart(0)
                                    MosaicPart(CurrentPart).MatchedPart(0) = Math.Abs(MosaicPart(CurrentPart).MatchedPart(2))
                                    MosaicPart(CurrentPart).MatchedPart(2) = CShort(change)
                                    change = MosaicPart(CurrentPart).Side(0)
                                    MosaicPart(CurrentPart).Side(0) = Math.Abs(MosaicPart(CurrentPart).Side(2))
                                    MosaicPart(CurrentPart).Side(2) = CShort(change)
                                    Side1 = 2
                                    MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                                    MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                                    MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                                    MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                                ElseIf MosaicPart(PartLoop2).Side(0) < 0 Then
                                    If MosaicPart(CurrentPart).Side(1) = 5 Then Side1 = 1 Else Side1 = 2
                                    If MosaicPart(CurrentPart).Side(Side1) = 5 Or MosaicPart(CurrentPart).Side(Side1) = 9 Then
                                        MosaicPart(CurrentPart).Side(0) = MosaicPart(CurrentPart).Side(Side1)
                                        MosaicPart(CurrentPart).Side(Side1) = -5
                                        MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                                        MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                                        MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                                        MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                                    Else
                                        GoodSideMatch = False
                                        MosaicPart(PartLoop2).Side(Count) = Math.Abs(MosaicPart(PartLoop2).Side(Count))
                                        MosaicPart(CurrentPart).Side(Side1) = Math.Abs(MosaicPart(CurrentPart).Side(Side1))
                                    End If
                                End If
                            ElseIf (Count = 0 And (Side1 = 1 Or Side1 = 2)) Then
                                If MosaicPart(CurrentPart).Side(0) > 0 Then
                                    MosaicPart(CurrentPart).Side(Side1) = Math.Abs(MosaicPart(CurrentPart).Side(0))
                                    Side1 = 0
                                    MosaicPart(CurrentPart).Side(Side1) = -5
                                    MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                                    MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                                    MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                                    MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                                End If
                            End If
                        End If
                    ElseIf MosaicPart(CurrentPart).Color = 2 And MosaicPart(PartLoop2).Color = 0 And (MosaicPart(PartLoop2).Side(0) = -5 Or MosaicPart(PartLoop2).Side(0) = -9) Then ' the key addition 
                        GoodSideMatch = False
                        MosaicPart(PartLoop2).Side(Count) = Math.Abs(MosaicPart(PartLoop2).Side(Count))
                        MosaicPart(CurrentPart).Side(Side1) = Math.Abs(MosaicPart(CurrentPart).Side(Side1))
                    ElseIf MosaicPart(CurrentPart).Color = 2 And MosaicPart(PartLoop2).Color = 0 And (MosaicPart(PartLoop2).Side(0) = 5 Or MosaicPart(PartLoop2).Side(0) = 9) Then ' the key addition
                        If MosaicPart(PartLoop2).Side(1) = -4 Then
                            Count = 1
                        ElseIf MosaicPart(PartLoop2).Side(2) = -4 Then
                            Count = 2
                        End If
                        MosaicPart(PartLoop2).Side(Count) = Math.Abs(MosaicPart(PartLoop2).Side(0))
                        MosaicPart(PartLoop2).Side(0) = -4
                        MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                        MosaicPart(CurrentPart).MatchedSide(Side1) = 0
                        MosaicPart(PartLoop2).MatchedPart(0) = CShort(CurrentPart)
                        MosaicPart(PartLoop2).MatchedSide(0) = CShort(Side1)
                        Count = 0
                    ElseIf MosaicPart(CurrentPart).Color = 0 And MosaicPart(PartLoop2).Color = 2 And MosaicPart(CurrentPart).Side(0) <> -4 Then ' the key addition
                        If MosaicPart(CurrentPart).Side(1) = -4 Then
                            Side1 = 1
                        ElseIf MosaicPart(CurrentPart).Side(2) = -4 Then
                            Side1 = 2
                        End If
                        MosaicPart(CurrentPart).Side(Side1) = Math.Abs(MosaicPart(CurrentPart).Side(0))
                        MosaicPart(CurrentPart).Side(0) = -4
                        MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                        MosaicPart(PartLoop2).MatchedSide(Count) = 0
                        MosaicPart(CurrentPart).MatchedPart(0) = CShort(PartLoop2)
                        MosaicPart(CurrentPart).MatchedSide(0) = CShort(Count)
                        Side1 = 0
                    ElseIf MosaicPart(CurrentPart).Color = 0 And MosaicPart(PartLoop2).Color = 3 Then
                        If Side1 <> 0 And MosaicPart(CurrentPart).Side(0) > 0 And Count = 0 Then ' only if this is the first bond
                            change = MosaicPart(CurrentPart).Side(Side1)
                            MosaicPart(CurrentPart).Side(Side1) = Math.Abs(MosaicPart(CurrentPart).Side(0))
                            MosaicPart(CurrentPart).Side(0) = CShort(change)
                            change = MosaicPart(CurrentPart).MatchedPart(Side1)
                            MosaicPart(CurrentPart).MatchedPart(Side1) = Math.Abs(MosaicPart(CurrentPart).MatchedPart(0))
                            Side1 = 0
                            MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(change)
                            MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                            MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                            MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                            MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                        ElseIf Side1 = 0 And MosaicPart(PartLoop2).Side(Count) = -2 Then
                            If MosaicPart(CurrentPart).Side(1) > 0 And MosaicPart(CurrentPart).Side(1) <> 3 And MosaicPart(CurrentPart).Side(1) <> 1 Then
                                Side1 = 1
                            ElseIf MosaicPart(CurrentPart).Side(2) > 0 And MosaicPart(CurrentPart).Side(2) <> 3 And MosaicPart(CurrentPart).Side(2) <> 1 Then
                                Side1 = 2
                            End If
                            change = MosaicPart(CurrentPart).MatchedPart(Side1)
                            MosaicPart(CurrentPart).MatchedPart(Side1) = MosaicPart(CurrentPart).MatchedPart(0)
                            MosaicPart(CurrentPart).MatchedPart(0) = CShort(change)
                            change = MosaicPart(CurrentPart).Side(Side1)
                            MosaicPart(CurrentPart).Side(Side1) = -2
                            MosaicPart(CurrentPart).Side(0) = CShort(change)
                            MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                            MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                            MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                            MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                        End If
                    End If
                End If
                ' A bond on side 0 of a Shape 2 part bonded to any other shape is swapped to side
                ' 1 or 2, the first holding a positive code other than 1, and both links are
                ' rewritten for the new slot. If neither qualifies, GoodSideMatch is cleared.
                If MosaicPart(CurrentPart).Shape = 2 And MosaicPart(PartLoop2).Shape <> 2 Then
                    If Side1 = 0 Then
                        If MosaicPart(CurrentPart).Side(1) > 0 And MosaicPart(CurrentPart).Side(1) <> 1 Then
                            Side1 = 1
                        ElseIf MosaicPart(CurrentPart).Side(2) > 0 And MosaicPart(CurrentPart).Side(2) <> 1 Then
                            Side1 = 2
                        Else
                            GoodSideMatch = False
                        End If
                        change = MosaicPart(CurrentPart).MatchedPart(0)
                        MosaicPart(CurrentPart).MatchedPart(0) = MosaicPart(CurrentPart).MatchedPart(Side1)
                        MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(change)
                        change = MosaicPart(CurrentPart).Side(0)
                        MosaicPart(CurrentPart).Side(0) = MosaicPart(CurrentPart).Side(Side1)
                        MosaicPart(CurrentPart).Side(Side1) = CShort(change)
                        MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                        MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                        MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                        MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                    End If
                ElseIf MosaicPart(CurrentPart).Shape <> 2 And MosaicPart(PartLoop2).Shape = 2 Then
                    If Count = 0 Then
                        If MosaicPart(PartLoop2).Side(1) > 0 And MosaicPart(PartLoop2).Side(1) <> 1 Then
                            Count = 1
                        ElseIf MosaicPart(PartLoop2).Side(2) > 0 And MosaicPart(PartLoop2).Side(2) <> 1 Then
                            Count = 2
                        Else
                            GoodSideMatch = False
                        End If
                        change = MosaicPart(PartLoop2).MatchedPart(0)
                        MosaicPart(PartLoop2).MatchedPart(0) = MosaicPart(PartLoop2).MatchedPart(Count)
                        MosaicPart(PartLoop2).MatchedPart(Count) = CShort(change)
                        change = MosaicPart(PartLoop2).Side(0)
                        MosaicPart(PartLoop2).Side(0) = MosaicPart(PartLoop2).Side(Count)
                        MosaicPart(PartLoop2).Side(Count) = CShort(change)
                        MosaicPart(PartLoop2).MatchedPart(Count) = CShort(CurrentPart)
                        MosaicPart(PartLoop2).MatchedSide(Count) = CShort(Side1)
                        MosaicPart(CurrentPart).MatchedPart(Side1) = CShort(PartLoop2)
                        MosaicPart(CurrentPart).MatchedSide(Side1) = CShort(Count)
                    End If
                End If
                ' After a bond, each Shape 2 part is rewritten so code 9 sits only on side 0 and
                ' code 2 only on sides 1 and 2, signs kept; the swaps above can carry either code
                ' into the other kind of slot, and the searches treat a 9 side differently from a
                ' 2.
                If MosaicPart(CurrentPart).Shape = 2 Then
                    If MosaicPart(CurrentPart).Side(0) = 2 Then MosaicPart(CurrentPart).Side(0) = 9
                    If MosaicPart(CurrentPart).Side(0) = -2 Then MosaicPart(CurrentPart).Side(0) = -9
                    If MosaicPart(CurrentPart).Side(1) = 9 Then MosaicPart(CurrentPart).Side(1) = 2
                    If MosaicPart(CurrentPart).Side(1) = -9 Then MosaicPart(CurrentPart).Side(1) = -2
                    If MosaicPart(CurrentPart).Side(2) = 9 Then MosaicPart(CurrentPart).Side(2) = 2
                    If MosaicPart(CurrentPart).Side(2) = -9 Then MosaicPart(CurrentPart).Side(2) = -2
                End If
                If MosaicPart(PartLoop2).Shape = 2 Then

                    If MosaicPart(PartLoop2).Side(0) = 2 Then MosaicPart(PartLoop2).Side(0) = 9
                    If MosaicPart(PartLoop2).Side(0) = -2 Then MosaicPart(PartLoop2).Side(0) = -9
                    If MosaicPart(PartLoop2).Side(1) = 9 Then MosaicPart(PartLoop2).Side(1) = 2
                    If MosaicPart(PartLoop2).Side(1) = -9 Then MosaicPart(PartLoop2).Side(1) = -2
                    If MosaicPart(PartLoop2).Side(2) = 9 Then MosaicPart(PartLoop2).Side(2) = 2
                    If MosaicPart(PartLoop2).Side(2) = -9 Then MosaicPart(PartLoop2).Side(2) = -2
                End If
                ' Count and Side1 here are the slots after any swaps above.
                If FirstBond Then PositionPart(CurrentPart, Side1, PartLoop2, Count)
                If FirstBond = False Then PositionPart(PartLoop2, Count, CurrentPart, Side1)
                FirstBond = False


            End If
            ' The Do loop body runs at least once, so even with NumParts 0 part 0 is visited and
            ' skipped as the dropped part.
            PartLoop = PartLoop + 1
        Loop While PartLoop <= NumParts

    End Sub
    ''' <summary>
    ''' While a drag is on, the dropped part's centre follows the pointer and each member keeps its
    ''' stored offset: with the dragged part at x 100 and a member at 180, the offset is 100 - 180 =
    ''' -80, so with the pointer at 150 the member goes to 150 + 80 = 230.
    ''' </summary>
    Private Sub form1_mousemove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim Count As Short, Count2 As Short
        If Dragging Then
            MosaicPart(CurrentPart).Center(1) = e.X
            MosaicPart(CurrentPart).Center(2) = e.Y
            For Count = 1 To MoveSeveral(0, 0)
                Count2 = CShort(MoveSeveral(Count, 0))
                MosaicPart(Count2).Center(1) = e.X - MoveSeveral(Count, 1)
                MosaicPart(Count2).Center(2) = e.Y - MoveSeveral(Count, 2)
            Next
            Me.Invalidate(RcDraw)
        End If
    End Sub
    ''' <summary>
    ''' Moves and turns CPart so its side CurrentSide lies against side MatchSide of MatchPart,
    ''' which is not changed. Side k of an n-sided part faces Angle - k * 360 / n degrees, so
    ''' CPart's new Angle makes that side face 180 degrees away from MatchPart's side, and the
    ''' centre moves out along MatchPart's side direction by the two centre-to-edge distances.
    ''' </summary>
    Public Sub PositionPart(ByVal CPart As Integer, ByVal CurrentSide As Integer, ByVal MatchPart As Integer, ByVal MatchSide As Integer)

        Dim Count, ind As Integer, tempangle As Double

        Dim PosVectors1(12, 1), PosVectors2(12, 1), PosVectors(12, 1) As Integer, tempsngle As Double
        ' Offset tables at 30 degree steps, 0.5235988 radians each, so row i points at i * 30
        ' degrees. Radius 80 serves square to square, 109 square with hexagon and 139 hexagon to
        ' hexagon, about 40 + 40, 40 + 69.28 and 69.28 + 69.28 from the half-widths Form1_Paint
        ' draws; row 12 repeats row 0 because AngleIndex can return 12.
        For Count = 0 To 12
            PosVectors(Count, 0) = CInt(80 * Math.Cos(0.5235988 * Count))
            PosVectors(Count, 1) = CInt(80 * Math.Sin(0.5235988 * Count))
            PosVectors1(Count, 0) = CInt(109 * Math.Cos(0.5235988 * Count))
            PosVectors1(Count, 1) = CInt(109 * Math.Sin(0.5235988 * Count))
            PosVectors2(Count, 0) = CInt(139 * Math.Cos(0.5235988 * Count))
            PosVectors2(Count, 1) = CInt(139 * Math.Sin(0.5235988 * Count))
        Next
        ' Pairs with a triangle use cos and sin directly, 0.017453293 turning degrees into
        ' radians. 46.18 is 2 * 23.09 and 63.09 is 23.09 + 40, with 23.09 close to the 23 pixel
        ' centre-to-edge distance of the triangle Form1_Paint draws.
        If MosaicPart(MatchPart).NumSides = 3 Then
            If MosaicPart(CPart).NumSides = 4 Then
                tempsngle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 120 * (MatchSide))
                MosaicPart(CPart).Center(1) = CSng(MosaicPart(MatchPart).Center(1) + 63.09 * Math.Cos(0.017453293 * tempsngle))
                MosaicPart(CPart).Center(2) = CSng(MosaicPart(MatchPart).Center(2) + 63.09 * Math.Sin(0.017453293 * tempsngle))
                ' Example: a triangle at Angle 0 matched on side 1 faces -120, that is 240; a
                ' square bonding by its side 2 gets Angle 0 + 180 + 180 - 120 = 240, so its side 2
                ' faces 240 - 180 = 60, opposite 240. Its centre moves 63.09 pixels toward 240
                ' degrees.
                MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle + 180 + 90 * (CurrentSide) - 120 * (MatchSide))
            End If
            If MosaicPart(CPart).NumSides = 3 Then
                tempsngle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 120 * (MatchSide))
                MosaicPart(CPart).Center(1) = CSng(MosaicPart(MatchPart).Center(1) + 46.18 * Math.Cos(0.017453293 * tempsngle))
                MosaicPart(CPart).Center(2) = CSng(MosaicPart(MatchPart).Center(2) + 46.18 * Math.Sin(0.017453293 * tempsngle))
                MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle + 180 + 120 * (CurrentSide) - 120 * (MatchSide))
            End If
            If MosaicPart(CPart).NumSides = 6 Then
                tempsngle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 120 * (MatchSide))
                MosaicPart(CPart).Center(1) = CSng(MosaicPart(MatchPart).Center(1) + 93.46 * Math.Cos(0.017453293 * tempsngle))
                MosaicPart(CPart).Center(2) = CSng(MosaicPart(MatchPart).Center(2) + 93.46 * Math.Sin(0.017453293 * tempsngle))
                MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle + 180 + 60 * (CurrentSide) - 120 * (MatchSide))
            End If
        ElseIf MosaicPart(MatchPart).NumSides = 4 And MosaicPart(CPart).NumSides = 3 Then
            tempangle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 90 * (MatchSide))
            MosaicPart(CPart).Center(1) = CSng(MosaicPart(MatchPart).Center(1) + 63.09 * Math.Cos(0.017453293 * tempangle))
            MosaicPart(CPart).Center(2) = CSng(MosaicPart(MatchPart).Center(2) + 63.09 * Math.Sin(0.017453293 * tempangle))
            MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle + 180 + 120 * (CurrentSide) - 90 * (MatchSide))
        ElseIf MosaicPart(MatchPart).NumSides = 4 And MosaicPart(CPart).NumSides = 4 Then
            ' Example: MatchPart at Angle 0 on side 1 faces 270, and AngleIndex(270) = 9 gives the
            ' offset (0, -80), straight up because screen y grows downward. A square bonding by
            ' side 3 gets Angle 0 - 180 + 270 - 90 = 0, so its side 3 faces -270, that is 90,
            ' opposite 270. Adding or subtracting 180 gives the same result after normalizing.
            tempangle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 90 * (MatchSide))
            ind = Me.AngleIndex(tempangle)
            MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 180 + 90 * (CurrentSide) - 90 * (MatchSide))
            MosaicPart(CPart).Center(1) = MosaicPart(MatchPart).Center(1) + PosVectors(ind, 0)
            MosaicPart(CPart).Center(2) = MosaicPart(MatchPart).Center(2) + PosVectors(ind, 1)
        ElseIf MosaicPart(MatchPart).NumSides = 4 And MosaicPart(CPart).NumSides = 6 Then
            tempangle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 90 * (MatchSide))
            ind = Me.AngleIndex(tempangle)
            MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 180 + 60 * (CurrentSide) - 90 * (MatchSide))
            MosaicPart(CPart).Center(1) = MosaicPart(MatchPart).Center(1) + PosVectors1(ind, 0)
            MosaicPart(CPart).Center(2) = MosaicPart(MatchPart).Center(2) + PosVectors1(ind, 1)
        ElseIf MosaicPart(MatchPart).NumSides = 6 And MosaicPart(CPart).NumSides = 3 Then
            tempangle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 60 * (MatchSide))
            MosaicPart(CPart).Center(1) = CSng(MosaicPart(MatchPart).Center(1) + 93.46 * Math.Cos(0.017453293 * tempangle))
            MosaicPart(CPart).Center(2) = CSng(MosaicPart(MatchPart).Center(2) + 93.46 * Math.Sin(0.017453293 * tempangle))
            MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle + 180 + 120 * (CurrentSide) - 60 * (MatchSide))
        ElseIf MosaicPart(MatchPart).NumSides = 6 And MosaicPart(CPart).NumSides = 4 Then
            tempangle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 60 * (MatchSide))
            ind = Me.AngleIndex(tempangle)
            MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 180 + 90 * (CurrentSide) - 60 * (MatchSide))
            MosaicPart(CPart).Center(1) = MosaicPart(MatchPart).Center(1) + PosVectors1(ind, 0)
            MosaicPart(CPart).Center(2) = MosaicPart(MatchPart).Center(2) + PosVectors1(ind, 1)
        ElseIf MosaicPart(MatchPart).NumSides = 6 And MosaicPart(CPart).NumSides = 6 Then
            tempangle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 60 * (MatchSide))
            ind = Me.AngleIndex(tempangle)
            MosaicPart(CPart).Angle = Me.NormalizeAngle(MosaicPart(MatchPart).Angle - 180 + 60 * (CurrentSide) - 60 * (MatchSide))
            MosaicPart(CPart).Center(1) = MosaicPart(MatchPart).Center(1) + PosVectors2(ind, 0)
            MosaicPart(CPart).Center(2) = MosaicPart(MatchPart).Center(2) + PosVectors2(ind, 1)
        End If

    End Sub

    ''' <summary>
    ''' Paints every part in index order, so a later part covers an earlier one. For each part it
    ''' draws, rotated about its centre by Angle, the body for its Shape and a tab or bump for each
    ''' side code, then the bond lines for its Name, and finally the letters, unrotated but placed
    ''' at rotated positions so text stays upright.
    ''' </summary>
    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim solidbrush As System.Drawing.SolidBrush
        Dim solidbrushn As System.Drawing.SolidBrush
        Dim label1 As System.Drawing.Font
        Dim label2 As System.Drawing.Font
        Dim solidbrushG As System.Drawing.SolidBrush
        Dim solidbrushB As System.Drawing.SolidBrush
        Dim solidbrushY As System.Drawing.SolidBrush
        Dim solidbrushW As System.Drawing.SolidBrush
        Dim solidbrushT As System.Drawing.SolidBrush
        Dim solidbrushR As System.Drawing.SolidBrush
        ' Brushes by Color: 0 salmon, 1 green, 2 blue, 3 yellow and any other value orange. Side
        ' tabs use them by code: 2 yellow, 3 green, 4 blue, 5 salmon and 7 white.
        label1 = New Font("Arial", 10)
        solidbrushG = New System.Drawing.SolidBrush(Color.MediumSpringGreen)
        solidbrushB = New System.Drawing.SolidBrush(Color.LightSkyBlue)
        solidbrushR = New System.Drawing.SolidBrush(Color.Salmon)
        solidbrushY = New System.Drawing.SolidBrush(Color.Yellow)
        solidbrushW = New System.Drawing.SolidBrush(Color.White)
        solidbrushT = New System.Drawing.SolidBrush(Color.Orange)
        solidbrush = New System.Drawing.SolidBrush(Color.Black)
        solidbrushn = New System.Drawing.SolidBrush(Color.Black)
        label2 = New Font("Arial", 8)
        Dim sFormat As New StringFormat()
        Dim Count, Count2 As Integer
        Dim tempsngle As Double
        Dim font3 As Font
        Dim myMatrix, myMatrix2, myMatrix3, mymatrix4 As Matrix
        Dim TempX, TempY, TempX2, TempY2 As Integer
        Dim pPoints As System.Drawing.PointF()
        Dim ptTop As PointF, ptTopRigt As PointF, ptBottomRight As PointF
        Dim pPoints4 As System.Drawing.PointF(), ptTopRigt4 As PointF
        Dim ptBottomRight4 As PointF, ptBottomLeft4 As PointF
        Dim DrawBorder4 As PointF()
        Dim ptLeft As PointF, ptTopLeft As PointF, ptTopRight As PointF
        Dim ptBottomLeft As PointF, ptBottomRigt As PointF, ptRight As PointF
        Dim pPoints3 As PointF()
        Dim solidbrushtemp As SolidBrush
        For Count = 0 To NumParts
            myMatrix = New Matrix()
            myMatrix2 = New Matrix()
            myMatrix3 = New Matrix()
            mymatrix4 = New Matrix()
            ' StartX and StartY become this part's centre for every drawing call below.
            StartX = CInt(MosaicPart(Count).Center(1))
            StartY = CInt(MosaicPart(Count).Center(2))

            solidbrushtemp = solidbrushT
            If 0 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushR
            If 1 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushG
            If 2 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushB
            If 3 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushY
            solidbrush = solidbrushtemp

            ' RotateAt about the centre turns everything drawn afterward about that point, so
            ' shapes are drawn in unrotated coordinates around (StartX, StartY).
            myMatrix.RotateAt(MosaicPart(Count).Angle, New PointF(StartX, StartY), MatrixOrder.Append)

            ' Set the Transform property to x.

            e.Graphics.Transform = myMatrix
            ' Shape 1 is the 80 by 80 square. With side k facing Angle - 90k, unrotated side 0 is
            ' on the right, 1 at the top, 2 on the left and 3 at the bottom. Abs makes bonded
            ' sides draw like free ones, so a bond keeps its tab visible.
            For Count2 = 0 To MosaicPart(Count).NumSides - 1
                If 1 = MosaicPart(Count).Shape Then
                    If Count2 = 0 Then
                        e.Graphics.FillRectangle(solidbrush, StartX - 40, StartY - 40, 80, 80)
                    End If
                    Select Case System.Math.Abs(MosaicPart(Count).Side(Count2))
                        Case 0
                        ' Code 1 is a bump in the part's own color, drawn only for sides 1 to 3;
                        ' tabs for codes 2 to 7 exist only for sides 0 to 2, and codes without a
                        ' Case, such as 8 or 9, draw nothing on a square.
                        Case 1
                            solidbrushtemp = solidbrush
                            If Count2 = 1 Then
                                e.Graphics.FillPie(solidbrushtemp, StartX - 40, StartY - 50, 80, 20, 180, 180)
                            End If
                            If Count2 = 2 Then
                                e.Graphics.FillPie(solidbrushtemp, StartX - 50, StartY - 40, 20, 80, 90, 180)
                            End If
                            If Count2 = 3 Then
                                e.Graphics.FillPie(solidbrushtemp, StartX - 40, StartY + 30, 80, 20, 0, 180)
                            End If
                        Case 2

                            solidbrushtemp = solidbrushY
                            If Count2 = 0 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX + 25, StartY - 40, 30, 80, 90, 180)
                                e.Graphics.DrawString("  Funct Grp", label2, solidbrushn, StartX + 28, StartY - 27, sFormat)
                            ElseIf Count2 = 1 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
                                e.Graphics.FillPie(solidbrushtemp, StartX - 40, StartY - 55, 80, 30, 0, 180)
                                e.Graphics.DrawString("  Funct Grp", label2, solidbrushn, StartX + 33, StartY - 40, sFormat)
                            ElseIf Count2 = 2 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX - 55, StartY - 40, 30, 80, 270, 180)
                                e.Graphics.DrawString("  Funct Grp", label2, solidbrushn, StartX - 40, StartY - 27, sFormat)
                            End If
                        Case 3
                            solidbrushtemp = solidbrushG
                            If Count2 = 0 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX + 20, StartY - 40, 40, 40, 90, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX + 20, StartY - 40, 40, 40, 90, 180)
                                e.Graphics.DrawString("CH3", label2, solidbrushn, StartX + 25, StartY - 30, sFormat)
                            ElseIf Count2 = 1 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
                                e.Graphics.FillPie(solidbrushtemp, StartX - 40, StartY - 60, 40, 40, 0, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 40, StartY - 60, 40, 40, 0, 180)
                                e.Graphics.DrawString("CH3", label2, solidbrushn, StartX - 10, StartY - 40, sFormat)
                            ElseIf Count2 = 2 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX - 60, StartY + 0, 40, 40, 270, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 60, StartY + 0, 40, 40, 270, 180)
                                e.Graphics.DrawString("CH3", label2, solidbrushn, StartX - 40, StartY + 10, sFormat)
                            End If

                        Case 4
                            solidbrushtemp = solidbrushB
                            If Count2 = 0 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX + 20, StartY - 40, 40, 40, 90, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX + 20, StartY - 40, 40, 40, 90, 180)
                                e.Graphics.DrawString("CH2", label2, solidbrushn, StartX + 25, StartY - 30, sFormat)
                            ElseIf Count2 = 1 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
                                e.Graphics.FillPie(solidbrushtemp, StartX - 40, StartY - 60, 40, 40, 0, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 40, StartY - 60, 40, 40, 0, 180)
                                e.Graphics.DrawString("CH2", label2, solidbrushn, StartX - 10, StartY - 40, sFormat)
                            ElseIf Count2 = 2 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX - 60, StartY + 0, 40, 40, 270, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 60, StartY + 0, 40, 40, 270, 180)
                                e.Graphics.DrawString("CH2", label2, solidbrushn, StartX - 40, StartY + 10, sFormat)
                            End If

                        Case 5
                            solidbrushtemp = solidbrushR
                            If Count2 = 0 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX + 20, StartY - 40, 40, 40, 90, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX + 20, StartY - 40, 40, 40, 90, 180)
                                e.Graphics.DrawString("CH", label2, solidbrushn, StartX + 25, StartY - 30, sFormat)
                            ElseIf Count2 = 1 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
                                e.Graphics.FillPie(solidbrushtemp, StartX - 40, StartY - 60, 40, 40, 0, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 40, StartY - 60, 40, 40, 0, 180)
                                e.Graphics.DrawString("CH", label2, solidbrushn, StartX - 10, StartY - 40, sFormat)
                            ElseIf Count2 = 2 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX - 60, StartY + 0, 40, 40, 270, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 60, StartY + 0, 40, 40, 270, 180)
                                e.Graphics.DrawString("CH", label2, solidbrushn, StartX - 40, StartY + 10, sFormat)
                            End If

                        Case 7

                            solidbrushtemp = solidbrushW
                            If Count2 = 0 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX + 20, StartY - 40, 40, 40, 90, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX + 20, StartY - 40, 40, 40, 90, 180)
                                e.Graphics.DrawString(" ?", label2, solidbrushn, StartX + 25, StartY - 30, sFormat)
                            ElseIf Count2 = 1 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
                                e.Graphics.FillPie(solidbrushtemp, StartX - 40, StartY - 60, 40, 40, 0, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 40, StartY - 60, 40, 40, 0, 180)
                                e.Graphics.DrawString(" ?", label2, solidbrushn, StartX - 10, StartY - 40, sFormat)
                            ElseIf Count2 = 2 Then
                                sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                                e.Graphics.FillPie(solidbrushtemp, StartX - 60, StartY + 0, 40, 40, 270, 180)
                                e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 60, StartY + 0, 40, 40, 270, 180)
                                e.Graphics.DrawString(" ?", label2, solidbrushn, StartX - 40, StartY + 10, sFormat)
                            End If

                    End Select
                End If
            Next
            ' Shapes 2 and 4 are the triangle with corners (-46.282, 0), (23, 40) and (23, -40);
            ' its right edge, 23 pixels from the centre, is side 0 and faces Angle.
            If MosaicPart(Count).Shape = 2 Or MosaicPart(Count).Shape = 4 Then
                If 0 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushR
                If 1 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushG
                If 2 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushB

                ptBottomLeft4 = New PointF(StartX - 46.282, StartY)
                ptBottomRight4 = New PointF(StartX + 23, StartY + 40)
                ptTopRigt4 = New PointF(StartX + 23, StartY - 40)
                DrawBorder4 = New PointF(2) {}
                DrawBorder4(0) = ptBottomLeft4
                DrawBorder4(1) = ptBottomRight4
                DrawBorder4(2) = ptTopRigt4
                pPoints4 = DrawBorder4

                e.Graphics.FillPolygon(solidbrushtemp, pPoints4)

                sFormat.FormatFlags = 0
                ' Side 1 faces Angle - 120. Tabs for codes 2 to 7 are drawn left of the centre, at
                ' 180 degrees, and turned by Angle + 60, which lands them at 240, the same as
                ' -120; the code 1 bump is drawn at the top, -90, and turned by a further -30.
                ' Color 3 parts show no Funct Grp tab here.
                Select Case System.Math.Abs(MosaicPart(Count).Side(1))


                    Case 1
                        myMatrix2.RotateAt(MosaicPart(Count).Angle - 30, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix2
                        e.Graphics.FillPie(solidbrushtemp, StartX - 40, StartY - 43, 78, 40, 180, 180)
                    Case 2
                        If MosaicPart(Count).Color <> 3 Then
                            solidbrushtemp = solidbrushY
                            sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                            myMatrix2.RotateAt(MosaicPart(Count).Angle + 60, New PointF(StartX, StartY), MatrixOrder.Append)
                            e.Graphics.Transform = myMatrix2
                            e.Graphics.FillPie(solidbrushtemp, StartX - 33, StartY - 37, 20, 75, 270, 180)
                            e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 33, StartY - 37, 20, 75, 270, 180)
                            e.Graphics.DrawString("  Funct Grp", label2, solidbrushn, StartX - 25, StartY - 29, sFormat)
                        End If
                    Case 3

                        solidbrushtemp = solidbrushG
                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        myMatrix2.RotateAt(MosaicPart(Count).Angle + 60, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix2

                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY, 30, 35, 270, 180)
                        e.Graphics.DrawString("CH3", label2, solidbrushn, StartX - 24, StartY + 6, sFormat)
                        e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 0, 30, 35, 270, 180)

                    Case 4
                        solidbrushtemp = solidbrushB
                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        myMatrix2.RotateAt(MosaicPart(Count).Angle + 60, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix2

                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY, 30, 35, 270, 180)
                        e.Graphics.DrawString("CH2", label2, solidbrushn, StartX - 24, StartY + 6, sFormat)
                        e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 0, 30, 35, 270, 180)

                    Case 5

                        solidbrushtemp = solidbrushR
                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        myMatrix2.RotateAt(MosaicPart(Count).Angle + 60, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix2

                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY, 30, 35, 270, 180)
                        e.Graphics.DrawString("CH", label2, solidbrushn, StartX - 24, StartY + 6, sFormat)
                        e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 0, 30, 35, 270, 180)


                    Case 7
                        solidbrushtemp = solidbrushW
                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        myMatrix2.RotateAt(MosaicPart(Count).Angle + 60, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix2

                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY, 30, 35, 270, 180)
                        e.Graphics.DrawString(" ?", label2, solidbrushn, StartX - 24, StartY + 6, sFormat)
                        e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 0, 30, 35, 270, 180)
                End Select
                ' This matrix has served its one rotation; side 2 uses its own.
                myMatrix2.Dispose()
                ' Side 2 faces Angle - 240, that is 120: left-drawn tabs are turned by Angle - 60
                ' and the top-drawn bump by Angle + 210, since 180 - 60 and -90 + 210 both give
                ' 120.
                Select Case System.Math.Abs(MosaicPart(Count).Side(2))
                    Case 1
                        If 0 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushR
                        If 2 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushB

                        myMatrix3.RotateAt(MosaicPart(Count).Angle + 210, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix3
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY - 43, 78, 40, 180, 180)
                    Case 2
                        If MosaicPart(Count).Color <> 3 Then
                            solidbrushtemp = solidbrushY
                            myMatrix3.RotateAt(MosaicPart(Count).Angle - 60, New PointF(StartX, StartY), MatrixOrder.Append)
                            e.Graphics.Transform = myMatrix3
                            sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                            e.Graphics.FillPie(solidbrushtemp, StartX - 33, StartY - 38, 20, 75, 270, 180)
                            e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 33, StartY - 38, 20, 75, 270, 180)
                            e.Graphics.DrawString("  Funct Grp", label2, solidbrushn, StartX - 27, StartY - 33, sFormat)
                        End If

                    Case 3

                        solidbrushtemp = solidbrushG
                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        myMatrix3.RotateAt(MosaicPart(Count).Angle - 60, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix3

                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY + 1, 30, 35, 270, 180)
                        e.Graphics.DrawString("CH3", label2, solidbrushn, StartX - 26, StartY + 6, sFormat)
                        e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 1, 30, 35, 270, 180)


                    Case 4
                        solidbrushtemp = solidbrushB
                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        myMatrix3.RotateAt(MosaicPart(Count).Angle - 60, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix3

                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY + 1, 30, 35, 270, 180)
                        e.Graphics.DrawString("CH2", label2, solidbrushn, StartX - 26, StartY + 6, sFormat)
                        e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 1, 30, 35, 270, 180)

                    Case 5

                        solidbrushtemp = solidbrushR
                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        myMatrix3.RotateAt(MosaicPart(Count).Angle - 60, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix3

                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY + 1, 30, 35, 270, 180)
                        e.Graphics.DrawString("CH", label2, solidbrushn, StartX - 26, StartY + 6, sFormat)
                        e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 1, 30, 35, 270, 180)


                    Case 7
                        solidbrushtemp = solidbrushW
                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        myMatrix3.RotateAt(MosaicPart(Count).Angle - 60, New PointF(StartX, StartY), MatrixOrder.Append)
                        e.Graphics.Transform = myMatrix3

                        sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                        e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY + 1, 30, 35, 270, 180)
                        e.Graphics.DrawString(" ?", label2, solidbrushn, StartX - 26, StartY + 6, sFormat)
                        e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 1, 30, 35, 270, 180)


                End Select
                myMatrix3.Dispose()
                ' Side 0 decorations are drawn left of the centre and turned by Angle + 180, which
                ' carries them to the right edge. On side 0 code 9 shows the same Funct Grp tab as
                ' 2, and Color 3 parts skip it.
                If System.Math.Abs(MosaicPart(Count).Side(0)) = 5 Then
                    solidbrushtemp = solidbrushR
                    sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    mymatrix4.RotateAt(MosaicPart(Count).Angle + 180, New PointF(StartX, StartY), MatrixOrder.Append)
                    e.Graphics.Transform = mymatrix4
                    sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY + 0, 30, 35, 270, 180)
                    e.Graphics.DrawString("CH", label2, solidbrushn, StartX - 25, StartY + 9, sFormat)
                    e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 0, 30, 35, 270, 180)

                ElseIf System.Math.Abs(MosaicPart(Count).Side(0)) = 4 Then
                    solidbrushtemp = solidbrushB
                    sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    mymatrix4.RotateAt(MosaicPart(Count).Angle + 180, New PointF(StartX, StartY), MatrixOrder.Append)
                    e.Graphics.Transform = mymatrix4
                    sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY + 0, 30, 35, 270, 180)
                    e.Graphics.DrawString("CH2", label2, solidbrushn, StartX - 25, StartY + 9, sFormat)
                    e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 0, 30, 35, 270, 180)

                ElseIf System.Math.Abs(MosaicPart(Count).Side(0)) = 7 Then
                    solidbrushtemp = solidbrushW
                    sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    mymatrix4.RotateAt(MosaicPart(Count).Angle + 180, New PointF(StartX, StartY), MatrixOrder.Append)
                    e.Graphics.Transform = mymatrix4
                    sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    e.Graphics.FillPie(solidbrushtemp, StartX - 38, StartY + 0, 30, 35, 270, 180)
                    e.Graphics.DrawString(" ?", label2, solidbrushn, StartX - 25, StartY + 9, sFormat)
                    e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 38, StartY + 0, 30, 35, 270, 180)
                ElseIf (System.Math.Abs(MosaicPart(Count).Side(0)) = 2 Or System.Math.Abs(MosaicPart(Count).Side(0)) = 9) AndAlso MosaicPart(Count).Color <> 3 Then
                    solidbrushtemp = solidbrushY
                    mymatrix4.RotateAt(MosaicPart(Count).Angle + 180, New PointF(StartX, StartY), MatrixOrder.Append)
                    e.Graphics.Transform = mymatrix4
                    sFormat.FormatFlags = StringFormatFlags.DirectionVertical
                    e.Graphics.FillPie(solidbrushtemp, StartX - 33, StartY - 38, 20, 75, 270, 180)
                    e.Graphics.DrawArc(New System.Drawing.Pen(Color.Black), StartX - 33, StartY - 38, 20, 75, 270, 180)
                    e.Graphics.DrawString("  Funct Grp", label2, solidbrushn, StartX - 25, StartY - 33, sFormat)
                End If

            End If
            mymatrix4.Dispose()
            ' Shape 3 is the hexagon, circumradius 80 and apothem 69.28. Here the sides are
            ' numbered 1 to 6, and a code 1 side draws a 60 degree wedge starting at -90 - 60
            ' * (k - 1), centred on -60 * k, where PositionPart puts side k.
            If MosaicPart(Count).Shape = 3 Then
                ' The body is filled yellow whatever the part's Color.
                solidbrushtemp = solidbrushY
                sFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft

                ptTop = New PointF(StartX, StartY - 80)
                ptTopRigt = New PointF(CSng(StartX + 69.28), StartY - 40)
                ptBottomRight = New PointF(CSng(StartX + 69.28), StartY + 40)
                Dim ptBottom As New PointF(StartX, StartY + 80)
                ptBottomLeft = New PointF(CSng(StartX - 69.28), StartY + 40)
                ptTopLeft = New PointF(CSng(StartX - 69.28), StartY - 40)

                Dim DrawBorder(5) As PointF
                DrawBorder(0) = ptTop
                DrawBorder(1) = ptTopRigt
                DrawBorder(2) = ptBottomRight
                DrawBorder(3) = ptBottom
                DrawBorder(4) = ptBottomLeft
                DrawBorder(5) = ptTopLeft
                pPoints = DrawBorder

                e.Graphics.FillPolygon(solidbrushtemp, pPoints)

                For Count2 = 1 To 6
                    If System.Math.Abs(MosaicPart(Count).Side(Count2)) = 1 Then

                        e.Graphics.FillPie(solidbrushtemp, StartX - 80, StartY - 80, 160, 160, -90 - 60 * (Count2 - 1), 60)
                    End If
                Next
                ' Inside the body a flat-topped hexagon outline with corners 70 pixels out and a
                ' circle of radius 60 are drawn in black.
                ptRight = New PointF(StartX + 70, StartY)
                ptTopRight = New PointF(StartX + 35, StartY - 61)
                ptTopLeft = New PointF(StartX - 35, StartY - 61)
                ptLeft = New PointF(StartX - 70, StartY)
                Dim ptLeft2 As New PointF(StartX - 35, StartY + 61)
                ptBottomRigt = New PointF(StartX + 35, StartY + 61)
                Dim DrawBorder2(5) As PointF
                DrawBorder2(0) = ptRight
                DrawBorder2(1) = ptTopRight
                DrawBorder2(2) = ptTopLeft
                DrawBorder2(3) = ptLeft
                DrawBorder2(4) = ptLeft2
                DrawBorder2(5) = ptBottomRigt
                pPoints3 = DrawBorder2

                e.Graphics.DrawPolygon(New System.Drawing.Pen(Color.Black), pPoints3)
                e.Graphics.DrawEllipse(New System.Drawing.Pen(Color.Black), StartX - 60, StartY - 60, 120, 120)
            End If

            ' Second pass for the part: bond lines are drawn under a fresh rotation about the
            ' centre, so they turn with the part.
            myMatrix.Dispose()
            ' A new 12 point bold font is made for each part's letters.
            font3 = New Font("Arial", 12, FontStyle.Bold)
            myMatrix = New Matrix()
            myMatrix2 = New Matrix()
            TempX = CInt(MosaicPart(Count).Center(1))
            TempY = CInt(MosaicPart(Count).Center(2))
            ' TempX2 and TempY2 place a letter's top-left corner 8 pixels up and left of the
            ' centre so the letter sits over it.
            TempX2 = CInt(MosaicPart(Count).Center(1) - 8)
            TempY2 = CInt(MosaicPart(Count).Center(2) - 8)
            solidbrushtemp = solidbrushT
            If 0 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushR
            If 1 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushG
            If 2 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushB
            If 3 = MosaicPart(Count).Color Then solidbrushtemp = solidbrushY
            solidbrush = solidbrushtemp

            myMatrix.RotateAt(MosaicPart(Count).Angle, New PointF(TempX, TempY), MatrixOrder.Append)

            e.Graphics.Transform = myMatrix
            sFormat.FormatFlags = 0
            ' Each Name gets its own bond lines, starting about 8 pixels from the centre to clear
            ' the centre letter; the part's rotation carries them round with it.
            If MosaicPart(Count).Name = "Methyl" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 28, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 8, TempY, TempX - 24, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY + 8, TempX, TempY + 24)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY - 8, TempX, TempY - 24)
            ElseIf MosaicPart(Count).Name = "Methylene" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 28, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 8, TempY, TempX - 28, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY + 8, TempX, TempY + 24)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY - 8, TempX, TempY - 24)
            ElseIf MosaicPart(Count).Name = "Methine" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 28, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 8, TempY, TempX - 28, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY + 8, TempX, TempY + 24)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY - 8, TempX, TempY - 28)
            ElseIf MosaicPart(Count).Name = "C4" Then

                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 8, TempY, TempX - 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY + 8, TempX, TempY + 35)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY - 8, TempX, TempY - 35)
            ElseIf MosaicPart(Count).Name = "Alcohol" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 35, TempY)
            ElseIf MosaicPart(Count).Name = "Chloride" Then

                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 12, TempY, TempX + 35, TempY)
            ElseIf MosaicPart(Count).Name = "Bromide" Then

                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 15, TempY, TempX + 35, TempY)
            ElseIf MosaicPart(Count).Name = "Iodide" Then

                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 6, TempY, TempX + 35, TempY)
            ElseIf MosaicPart(Count).Name = "Amine4" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 8, TempY, TempX - 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY + 8, TempX, TempY + 35)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX, TempY - 8, TempX, TempY - 35)
            ElseIf MosaicPart(Count).Name = "Ketone" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 8, TempY, TempX - 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 2, TempY - 8, TempX + 2, TempY - 26)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 2, TempY - 8, TempX - 2, TempY - 26)
            ElseIf MosaicPart(Count).Name = "Ether" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 8, TempY, TempX - 35, TempY)
            ElseIf MosaicPart(Count).Name = "Aldehyde" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 8, TempY, TempX - 24, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 2, TempY - 8, TempX + 2, TempY - 26)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 2, TempY - 8, TempX - 2, TempY - 26)
            ElseIf MosaicPart(Count).Name = "Nitrile" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 35, TempY)
            ElseIf MosaicPart(Count).Name = "Acid" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 28, TempY, TempX + 35, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX - 3, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 20, TempY, TempX - 24, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 16, TempY - 8, TempX + 16, TempY - 26)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 20, TempY - 8, TempX + 20, TempY - 26)
            ElseIf MosaicPart(Count).Name = "Alkene" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY + 2, TempX + 20, TempY + 2)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY - 2, TempX + 20, TempY - 2)

                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY + 7, TempX - 12, TempY + 20)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY - 7, TempX - 12, TempY - 20)
            ElseIf MosaicPart(Count).Name = "AlkeneH" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY + 2, TempX + 20, TempY + 2)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY - 2, TempX + 20, TempY - 2)
                ' Which of the two slanted lines is short depends on whether side 1 holds code 1,
                ' matching the H placed below at Angle + 240 or Angle + 120.
                If MosaicPart(Count).Side(1) = 1 Then
                    e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY + 7, TempX - 9, TempY + 15)
                    e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY - 7, TempX - 12, TempY - 20)
                Else
                    e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY + 7, TempX - 12, TempY + 20)
                    e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY - 7, TempX - 9, TempY - 15)

                End If
            ElseIf MosaicPart(Count).Name = "AlkeneH2" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY + 2, TempX + 20, TempY + 2)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY - 2, TempX + 20, TempY - 2)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY + 7, TempX - 9, TempY + 15)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY - 7, TempX - 9, TempY - 15)
            ElseIf MosaicPart(Count).Name = "NH" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 20, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY + 7, TempX - 9, TempY + 15)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY - 7, TempX - 12, TempY - 20)
            ElseIf MosaicPart(Count).Name = "N" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 20, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY + 7, TempX - 12, TempY + 20)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY - 7, TempX - 12, TempY - 20)
            ElseIf MosaicPart(Count).Name = "NH2" Then
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX + 8, TempY, TempX + 20, TempY)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY + 7, TempX - 12, TempY + 20)
                e.Graphics.DrawLine(New System.Drawing.Pen(Color.Black), TempX - 4, TempY - 7, TempX - 12, TempY - 20)
            End If
            myMatrix.Dispose()
            ' RotateAt(0) leaves the identity, so letters stay upright while their positions add
            ' Angle by hand. A letter 35 pixels out at Angle + 90 sits at X + 35 cos and Y + 35
            ' sin, less 8 to centre it: for Methyl at Angle 0 the first H lands at (X - 8, Y +
            ' 27), at the end of the downward line.
            myMatrix2.RotateAt(0, New PointF(TempX, TempY), MatrixOrder.Append)
            tempsngle = MosaicPart(Count).Angle
            e.Graphics.Transform = myMatrix2
            If MosaicPart(Count).Name = "Methyl" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 90)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 90)) - 8), sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 180)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 180)) - 8), sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 270)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 270)) - 8), sFormat)

            ElseIf MosaicPart(Count).Name = "Methylene" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 90)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 90)) - 8), sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 270)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 270)) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "Methine" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 90)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 90)) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "C4" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
            ElseIf MosaicPart(Count).Name = "Alcohol" Then
                e.Graphics.DrawString("O", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX - 12 * Math.Cos(0.0174 * (tempsngle)) - 8), CSng(TempY - 20 * Math.Sin(0.0174 * (tempsngle)) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "Chloride" Then
                e.Graphics.DrawString("Cl", font3, solidbrushn, TempX2, TempY2, sFormat)
            ElseIf MosaicPart(Count).Name = "Bromide" Then
                e.Graphics.DrawString("Br", font3, solidbrushn, TempX2, TempY2, sFormat)
            ElseIf MosaicPart(Count).Name = "Iodide" Then
                e.Graphics.DrawString("I", font3, solidbrushn, TempX2, TempY2, sFormat)
            ElseIf MosaicPart(Count).Name = "Amine4" Then
                e.Graphics.DrawString("N", font3, solidbrushn, TempX2, TempY2, sFormat)
            ElseIf MosaicPart(Count).Name = "NH" Then
                e.Graphics.DrawString("N", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 240)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 240)) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "N" Then
                e.Graphics.DrawString("N", font3, solidbrushn, TempX2, TempY2, sFormat)
            ElseIf MosaicPart(Count).Name = "NH2" Then
                e.Graphics.DrawString("N", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 120)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 120)) - 8), sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 240)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 240)) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "Ketone" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("O", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 270)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 270)) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "Ether" Then
                e.Graphics.DrawString("O", font3, solidbrushn, TempX2, TempY2, sFormat)
            ElseIf MosaicPart(Count).Name = "Aldehyde" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("O", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 270)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 270)) - 8), sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX - 27 * Math.Cos(0.0174 * tempsngle) - 8), CSng(TempY - 27 * Math.Sin(0.0174 * tempsngle) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "Nitrile" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("N", font3, solidbrushn, CSng(TempX - 12 * Math.Cos(0.0174 * tempsngle) - 8), CSng(TempY - 20 * Math.Sin(0.0174 * tempsngle) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "Acid" Then
                e.Graphics.DrawString("C", font3, solidbrushn, CSng(TempX + 18 * Math.Cos(0.0174 * tempsngle) - 8), CSng(TempY + 18 * Math.Sin(0.0174 * tempsngle) - 8), sFormat)
                e.Graphics.DrawString("O", font3, solidbrushn, CSng(TempX + 39 * Math.Cos(0.0174 * (tempsngle + 299)) - 8), CSng(TempY + 39 * Math.Sin(0.0174 * (tempsngle + 299)) - 8), sFormat)
                e.Graphics.DrawString("O", font3, solidbrushn, CSng(TempX - 13 * Math.Cos(0.0174 * (tempsngle)) - 8), CSng(TempY - 13 * Math.Sin(0.0174 * (tempsngle)) - 8), sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX - 32 * Math.Cos(0.0174 * (tempsngle)) - 8), CSng(TempY - 32 * Math.Sin(0.0174 * (tempsngle)) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "Alkene" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
            ElseIf MosaicPart(Count).Name = "AlkeneH" Then
                If MosaicPart(Count).Side(1) = 1 Then
                    e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                    e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 240)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 240)) - 8), sFormat)
                Else
                    e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                    e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 120)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 120)) - 8), sFormat)
                End If
            ElseIf MosaicPart(Count).Name = "AlkeneH2" Then
                e.Graphics.DrawString("C", font3, solidbrushn, TempX2, TempY2, sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 120)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 120)) - 8), sFormat)
                e.Graphics.DrawString("H", font3, solidbrushn, CSng(TempX + 35 * Math.Cos(0.017453293 * (tempsngle + 240)) - 8), CSng(TempY + 35 * Math.Sin(0.017453293 * (tempsngle + 240)) - 8), sFormat)
            ElseIf MosaicPart(Count).Name = "Phenyl" Then
                ' Phenyl, Ortho, Meta and Para parts all show the single word Phenyl, placed at a
                ' fixed offset from the centre with no rotation.
                e.Graphics.DrawString("Phenyl", label1, solidbrushn, TempX - 20, TempY - 8, sFormat)
            ElseIf MosaicPart(Count).Name = "Ortho" Then
                e.Graphics.DrawString("Phenyl", label1, solidbrushn, TempX - 20, TempY - 8, sFormat)
            ElseIf MosaicPart(Count).Name = "Meta" Then
                e.Graphics.DrawString("Phenyl", label1, solidbrushn, TempX - 20, TempY - 8, sFormat)
            ElseIf MosaicPart(Count).Name = "Para" Then
                e.Graphics.DrawString("Phenyl", label1, solidbrushn, TempX - 20, TempY - 8, sFormat)
            End If
            myMatrix2.Dispose()

        Next
    End Sub
    ''' <summary>
    ''' Public so any caller can request a repaint; Invalidate queues a Paint rather than drawing at
    ''' once.
    ''' </summary>
    Public Sub Redraw()
        Me.Invalidate(RcDraw)

    End Sub

    ''' <summary>
    ''' Each Add button opens the default instance of its dialog; the NMR_Mosaic prefix is needed
    ''' because this form has controls with the same names.
    ''' </summary>
    Private Sub AddMethyl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddMethyl.Click
        NMR_Mosaic.AddMethyl.DefInstance.Show()
    End Sub

    Private Sub AddMethylene_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddMethylene.Click
        NMR_Mosaic.AddMethylene.DefInstance.Show()

    End Sub

    Private Sub AddMethine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddMethine.Click
        NMR_Mosaic.AddMethine.DefInstance.Show()
    End Sub

    Private Sub AddFunctGrp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddFunctGrp.Click
        NMR_Mosaic.AddFunctGrp.DefInstance.Show()
    End Sub

    Private Sub Quat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Quat.Click
        AddQuat.DefInstance.Show()
    End Sub
    ''' <summary>
    ''' Turns an angle in degrees into the nearest 30 degree table row, with a 5 degree bias: 270
    ''' gives CInt(275 / 30) = 9, and 358 gives CInt(12.1) = 12, the row that repeats row 0. Results
    ''' above 12 or below 0 are wrapped by 12 rows.
    ''' </summary>
    Private Function AngleIndex(ByVal Angle As Double) As Integer
        Dim tempIndex As Integer

        tempIndex = CInt((Angle + 5) / 30)
        While tempIndex > 12
            tempIndex = tempIndex - 12
        End While
        While tempIndex < 0
            tempIndex = tempIndex + 12
        End While
        Return tempIndex
    End Function
    ''' <summary>
    ''' Brings an angle into the range 0 up to but not including 360 by whole turns: -90 becomes 270
    ''' and 720 becomes 0. PositionPart and FindConnections pass every computed angle through it
    ''' before storing or comparing.
    ''' </summary>
    Private Function NormalizeAngle(ByVal angle As Double) As Double
        Dim tempAngle As Double

        tempAngle = angle
        While tempAngle < 0
            tempAngle = tempAngle + 360
        End While
        While tempAngle >= 360
            tempAngle = tempAngle - 360
        End While

        Return tempAngle
    End Function

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The license check runs at load, after the constructor has built the board and the sound
        ' lists, and its result is PartLimit.
        CheckLicense()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Shows the help window, the same one the constructor opens.
        HelpWindow.DefInstance.Show()

    End Sub

    ''' <summary>
    ''' End stops the whole program at once.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        End
    End Sub

    ''' <summary>
    ''' Empties the board by resetting the counters only: NumParts -1 removes every part from
    ''' painting and hit tests, while the MosaicPart entries themselves are not cleared here. The
    ''' license is checked again afterward.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        PartNum = 0
        NumParts = -1
        Dim snd As Sound
        snd = New Sound
        If PlaySound.Checked Then
            ' Any exception from playing the flush sound is swallowed, so a missing file does not
            ' stop the reset.
            Try
                snd.PlaySoundFile(CurDir() & "\toilet_flush.wav")
            Catch
            End Try
        End If
        Me.Invalidate(RcDraw)
        CheckLicense()
    End Sub

    ''' <summary>
    ''' Sets PartLimit to 20 or 2 by one of three routes chosen from registry values: a site license
    ''' whose Val1 leaves 1 modulo 823, an expired site license whose Val1 leaves 2, or a
    ''' per-installation license file read by CheckLicenseGood. A missing registry key ends the
    ''' program after a message, and an inactive license may lead into GetLicenseKey.
    ''' </summary>
    Private Sub CheckLicense()

        Dim rkey As RegistryKey
        Dim StartDate, EndDate As Date
        Dim EndTime, Timeval, Number As Long
        Dim GoodLicense As Boolean
        ' Elapsed times in the license code are seconds from this fixed StartDate to the current
        ' time in UTC; EndDate's initial value here is replaced before use.
        StartDate = New DateTime(2005, 2, 1, 12, 1, 1)
        EndDate = New DateTime(2005, 1, 13, 4, 0, 0)
        PartNum = 0
        Dim ApplKey As Short
        ' Opened read-only; every later registry write reopens the key with write access.
        rkey = Registry.LocalMachine.OpenSubKey("Software\ONSNPTBJD", False)
        If rkey Is Nothing Then
            ' The help window stops being topmost before each modal message, and Strng is set just
            ' before each dialog opens.
            HelpWindow.DefInstance.TopMost = False
            'Have to click OK on message
            Strng = "The NMR Mosaic has not been installed properly.  Please see the web site at http://www.college.example/academics/chemistry/nmr.html for program installation files."
            OKMessage.DefInstance.ShowDialog()
            Me.Hide()
            End
        Else
            ' Val1 is read as a number: with Val1 824, 824 Mod 823 = 1 selects the site-license
            ' branch.
            Number = CLng(rkey.GetValue("Val1", "False"))
            If Number Mod 823 = 1 Then

                ' Val2 times 100000 is the site expiry in seconds after StartDate, compared with
                ' the seconds elapsed now.
                EndTime = CLng(rkey.GetValue("Val2", "False") * 100000)
                EndDate = Now()
                EndDate = EndDate.ToUniversalTime()
                Timeval = DateDiff(DateInterval.Second, StartDate, EndDate)

                If Timeval < EndTime Then
                    GoodLicense = True
                    PartLimit = 20
                    ' Number is the time left in days, truncated to tenths and then rounded:
                    ' 1,000,000 seconds left gives Int(115.7) / 10 = 11.5, and CLng rounds 11.5 to
                    ' 12. Under 14 the warning appears, once per run because JustStarted is then
                    ' cleared.
                    Number = CLng(Int((EndTime - Timeval) / 8640) / 10)
                    If Number < 14 And JustStarted Then
                        HelpWindow.DefInstance.TopMost = False
                        Strng = "License expires in " & Int((EndTime - Timeval) / 86400) & " days and " & Math.Round(((EndTime - Timeval) / 86400 - Int((EndTime - Timeval) / 86400)) * 24) & " hours."
                        'Have to click OK on message
                        OKMessage.DefInstance.ShowDialog()
                        JustStarted = False
                        Exit Sub
                    End If

                Else
                    HelpWindow.DefInstance.TopMost = False


                    Strng = CStr("Site license has expired.  Limited to three pieces.")
                    'Have to click OK on message
                    OKMessage.DefInstance.ShowDialog()

                    GoodLicense = False
                    PartLimit = 2
                    Number = CLng(rkey.GetValue("Val1", "False"))
                    Dim rkey2 As RegistryKey
                    ' The expired state is kept by writing Val1 back one higher: 824 becomes 825,
                    ' which leaves 2 modulo 823, so every later check takes the short branch
                    ' below.
                    rkey2 = Registry.LocalMachine.OpenSubKey("Software\ONSNPTBJD", True)
                    rkey2.SetValue("Val1", Number + 1)

                End If
                Exit Sub
            ElseIf Number Mod 823 = 2 Then
                HelpWindow.DefInstance.TopMost = False
                Strng = CStr("Site license has expired.  Limited to three pieces.")
                'Have to click OK on message
                OKMessage.DefInstance.ShowDialog()

                GoodLicense = False
                PartLimit = 2
                Exit Sub
            End If
            Randomize()
            Number = CLng(rkey.GetValue("Val3", "False"))
            ' When Val3 holds 9999, a random value from 1 to 2999 replaces it, and WriteLicense(0)
            ' writes a fresh file that never grants the full limit before the purchase prompt; any
            ' other Val3 is checked against the license file instead.
            If Number = 9999 Then
                ApplKey = CShort(Int(2999 * Rnd() + 1))
                rkey = Registry.LocalMachine.OpenSubKey("Software\ONSNPTBJD", True)
                rkey.SetValue("Val3", ApplKey)
                WriteLicense(0)
                PartLimit = 2
                HelpWindow.DefInstance.TopMost = False

                Strng = CStr("You do not have an active license; you will be limited to 3 parts.  Would you like to purchase a license online now?")
                YesNoChoice.DefInstance.ShowDialog()

                ' YesNoAnswer is read after YesNoChoice closes; Yes leads into entering a key.
                If YesNoAnswer = CStr("Yes") Then
                    GetLicenseKey()
                End If
            Else
                ' CheckLicenseGood sets PartLimit 20 itself when the file is good.
                GoodLicense = CheckLicenseGood()
                If GoodLicense = False Then
                    PartLimit = 2
                    HelpWindow.DefInstance.TopMost = False

                    Strng = CStr("You do not have an active license; you will be limited to 3 parts.  Would you like to purchase a license online now?")
                    YesNoChoice.DefInstance.ShowDialog()

                    If YesNoAnswer = CStr("Yes") Then
                        GetLicenseKey()
                    End If

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes NMRMosaic.lic in the current directory as random filler around five values that
    ''' CheckLicenseGood reads back in the same order and types: an Int64 whose last two digits
    ''' count the filler after it, the Val3 value as a Single plus a multiple of 3001, Days plus a
    ''' multiple of 2377, the expiry in seconds after StartDate, and a marker that is a multiple of
    ''' 2999 only when Days is above 0. A change to any write here needs the same change to the
    ''' reads.
    ''' </summary>
    Public Sub WriteLicense(ByVal Days As Integer)
        Dim fstream As FileStream
        fstream = New FileStream("NMRMosaic.lic", FileMode.OpenOrCreate)
        Dim tempint1 As Long, tempint As Integer
        Dim StartDate, EndDate As Date
        Dim EndTime, Timeval As Long
        StartDate = New DateTime(2005, 2, 1, 12, 1, 1)
        EndDate = New DateTime(2005, 1, 13, 4, 0, 0)
        Dim TempVar1 As Short
        Dim writer As BinaryWriter
        Dim rkey As RegistryKey
        Dim tempsng As Single
        writer = New BinaryWriter(fstream)
        rkey = Registry.LocalMachine.OpenSubKey("Software\ONSNPTBJD", False)

        ' CLng of a non-numeric value throws, so Val3 must hold a number by the time this runs.
        TempVar1 = CShort(CLng(rkey.GetValue("Val3", "False")))

        ' Randomize with the timer reseeds Rnd so filler, positions and multipliers differ on
        ' every write.
        Randomize(DateAndTime.Timer)
        ' Six random Singles open the file; CheckLicenseGood reads past them without checking
        ' them.
        For tempint1 = 0 To 5
            tempsng = CInt(1000000000 * Rnd())
            writer.Write(tempsng)

        Next

        ' tempint, 1 to 50, becomes the last two digits of EndTime because EndTime is a whole
        ' multiple of 100 plus tempint: 123400 + 37 ends in 37, and the loop below then writes 38
        ' Singles, for 0 to 37.
        tempint = CInt(49 * Rnd() + 1)
        EndTime = CLng(988898 * Rnd() + 11100) * 100 + tempint
        writer.Write(EndTime)

        For tempint1 = 0 To tempint
            tempsng = CInt(1000000000 * Rnd())
            writer.Write(tempsng)

        Next

        ' Val3 plus 3001 times 1 to 21, written as a Single; even 2999 + 3001 * 21 = 66020 is far
        ' below 2^24, where a Single stops holding every integer, so Mod 3001 recovers the value.
        EndTime = CInt(TempVar1 + 3001 * Int(21 * Rnd() + 1))
        writer.Write(CSng(EndTime))
        ' Days plus 2377 times 1 to 1488, so Mod 2377 gives Days back for any Days below 2377.
        EndTime = CLng(Days + 2377 * Int(1488 * Rnd() + 1))
        writer.Write(EndTime)
        EndDate = Now()
        EndDate = EndDate.ToUniversalTime()
        ' The expiry: now plus Days whole days, or, for Days 0, now plus 86400 - 10000 = 76400
        ' seconds, a little over 21 hours.
        If Days > 0 Then
            Timeval = DateDiff(DateInterval.Second, StartDate, EndDate) + 86400 * Days
        Else
            Timeval = DateDiff(DateInterval.Second, StartDate, EndDate) + 86400 - 10000
        End If
        writer.Write(Timeval)
        ' The marker is 2999 times 1 to 21, plus 987 when Days is 0; CheckLicenseGood accepts only
        ' a multiple of 2999, so a Days 0 file never grants the full limit.
        If Days > 0 Then

            EndTime = CInt(2999 * Int(21 * Rnd() + 1))
        Else
            EndTime = CInt(2999 * Int(21 * Rnd() + 1)) + 987
        End If
        writer.Write(EndTime)

        ' Trailing filler, from 9 + tempint to 100, is never read back.
        For tempint1 = 9 + tempint To 100
            tempsng = CInt(1000000000 * Rnd())
            writer.Write(tempsng)

        Next
        ' Closing the writer flushes its buffer and closes the stream under it.
        writer.Close()
        fstream.Close()

    End Sub

    ''' <summary>
    ''' Reads the license file in WriteLicense's layout and ends the program if the value stored in
    ''' it does not match Val3. Returns True, with PartLimit 20, only when now is before the stored
    ''' expiry, fewer days remain than the stored Days, and the marker is a multiple of 2999; an
    ''' expired file whose marker still is one is rewritten with WriteLicense(0), so the expiry
    ''' notice appears once.
    ''' </summary>
    Public Function CheckLicenseGood() As Boolean

        Dim rkey As RegistryKey
        Dim fstream As FileStream
        ' OpenOrCreate makes an empty file if none exists, and the first read then fails with an
        ' end-of-stream exception that is not caught here.
        fstream = New FileStream("NMRMosaic.lic", FileMode.OpenOrCreate)
        Dim tempint1 As Long, PeriodDays As Integer, PeriodTime As Long, tempint As Integer
        Dim StartDate, EndDate As Date
        Dim EndTime, Timeval As Long
        StartDate = New DateTime(2005, 2, 1, 12, 1, 1)
        EndDate = New DateTime(2005, 1, 13, 4, 0, 0)
        Dim TempVar1 As Short
        Dim TempSinge As Single
        Dim reader As BinaryReader
        Dim TempString As String

        Dim FileOkay As Boolean
        reader = New BinaryReader(fstream)
        rkey = Registry.LocalMachine.OpenSubKey("Software\ONSNPTBJD", False)

        TempVar1 = CShort(CLng(rkey.GetValue("Val3", "False")))

        CheckLicenseGood = False

        For tempint1 = 0 To 5
            TempSinge = reader.ReadSingle()
        Next

        ' The last two decimal digits of this Int64 count the filler to skip, plus one: 37 skips
        ' 38 Singles.
        EndTime = reader.ReadInt64()
        TempString = CStr(EndTime)
        TempString = Strings.Right(TempString, 2)
        tempint1 = CLng(TempString)


        For tempint = 0 To CInt(tempint1)
            TempSinge = reader.ReadSingle()
        Next
        EndTime = CLng(rkey.GetValue("Val3", "False"))

        tempint1 = CLng(reader.ReadSingle())


        ' EndTime now holds Val3, and the stored Single Mod 3001 must equal it: with Val3 1234 and
        ' a stored 1234 + 3001 * 5 = 16239, 16239 Mod 3001 = 1234.
        If EndTime <> tempint1 Mod 3001 Then
            Strng = "The NMR Mosaic has not been installed properly.  Please see the web site at http://www.college.example/academics/chemistry/nmr.html for program installation files."
            'Have to click OK on message
            OKMessage.DefInstance.ShowDialog()
            Me.Hide()
            End
        End If

        ' Three Int64 values follow in write order: Days plus its multiple of 2377, the expiry in
        ' seconds, and the marker.
        EndTime = reader.ReadInt64()
        PeriodDays = CInt(EndTime Mod 2377)

        PeriodTime = reader.ReadInt64()

        EndTime = reader.ReadInt64()
        TempString = CStr(EndTime)
        reader.Close()
        fstream.Close()


        FileOkay = False

        EndDate = Now()
        EndDate = EndDate.ToUniversalTime()
        Timeval = DateDiff(DateInterval.Second, StartDate, EndDate)
        ' The file is good when now is before PeriodTime, the days left, as a fraction, are fewer
        ' than PeriodDays, and the marker divides by 2999. With 30 granted days and 10 left all
        ' three hold; a file whose expiry lies further out than its own Days fails.
        If Timeval < PeriodTime And (PeriodTime - Timeval) / 86400 < PeriodDays And CLng(TempString) Mod 2999 = 0 Then
            FileOkay = True
            CheckLicenseGood = True
            PartLimit = 20
            ' Warns, once per run through JustStarted, when under 5 days remain, using the same
            ' tenths-of-a-day rounding as CheckLicense.
            If Int((PeriodTime - Timeval) / 8640) / 10 < 5 And JustStarted Then

                Strng = "License expires in " & Int((PeriodTime - Timeval) / 86400) & " days and " & Math.Round(((PeriodTime - Timeval) / 86400 - Int((PeriodTime - Timeval) / 86400)) * 24) & " hours."
                'Have to click OK on message
                OKMessage.DefInstance.ShowDialog()
                JustStarted = False

            End If
        End If

        ' The rewrite with Days 0 adds 987 to the marker, so on later checks neither branch here
        ' matches and the file simply reads as inactive.
        If FileOkay = False And CLng(TempString) Mod 2999 = 0 Then
            WriteLicense(0)
            PartLimit = 2

            Strng = CStr("Your license has recently expired.")
            'Have to click OK on message
            OKMessage.DefInstance.ShowDialog()

        End If

    End Function

    ''' <summary>
    ''' Shows GetKeyFromServer until it yields a key that passes three checks, then writes a license
    ''' file for the key's day count and sets PartLimit 20. The key is read as hex fields at fixed
    ''' character positions, 1 to 4, 5 to 6, 7 to 8 and 9 to 11, followed by a two-digit decimal
    ''' checksum at 12 to 13; an empty key offers a retry, and refusing ends the program.
    ''' </summary>
    Public Sub GetLicenseKey()
        Dim Timeoffset1, Timeoffset2, MidNight As Integer, BadDate, licensevalue, keysum As Long
        Dim key As String, xeen As Boolean, ProgID As Integer, tempkey As String, ApplKey As Integer
        Dim rkey As RegistryKey

        rkey = Registry.LocalMachine.OpenSubKey("Software\ONSNPTBJD", False)
        ApplKey = CInt(rkey.GetValue("Val3", "False"))


NewDate:
        BadDate = CLng(2999 * Int(Rnd() * 19 + 1) + ApplKey)
        keysum = BadDate

        key = Hex(BadDate)

        Do While Len(key) < 4
            key = "0" & key
        Loop
        tempkey = key
        Timeoffset1 = Month(Now)
        BadDate = CLng(13 * Int(Rnd() * 18 + 1) + Timeoffset1)
        keysum = keysum + BadDate


        key = Hex(BadDate)
        Do While Len(key) < 2
            key = "0" & key
        Loop
        tempkey = tempkey & key

        Timeoffset2 = DateAndTime.Day(Now)
        BadDate = CLng(37 * Int(Rnd() * 6 + 1) + Timeoffset2)

        keysum = keysum + BadDate

        key = Hex(BadDate)
        Do While Len(key) < 2
            key = "0" & key
        Loop
        tempkey = tempkey & key

        BadDate = CLng(keysum - 100 * Int(keysum / 100))

        key = CStr(BadDate)

        Do While Len(key) < 2
            key = "0" & key
        Loop
        tempkey = tempkey & key

' Strng is cleared first, so an empty result means no key came back from the dialog.
TryAgain:
        Strng = ""
        GetKeyFromServer.DefInstance.ShowDialog()

        key = Strng

        If Len(key) = 0 Then
            Strng = CStr("Click YES to try again.  Click NO to exit program.")
            YesNoChoice.DefInstance.ShowDialog()

            If YesNoAnswer = CStr("Yes") Then
                GoTo TryAgain
            Else
                End
            End If
        End If

        If Len(key) = 0 Then End

        ' The first field modulo 2999 must equal Val3: with Val3 1234, hex 27F7 is 10231 = 3 *
        ' 2999 + 1234, which passes.
        ProgID = (CInt("&H" & Mid(key, 1, 4)) Mod 2999)

        Strng = CStr("Program ID = " & ApplKey)

        ' The second and third fields, modulo 13 and 37, give a month and a day that must pass the
        ' date test below.
        Timeoffset1 = CInt("&H" & Mid(key, 5, 2)) Mod 13
        Strng = Strng & CStr(" Month = " & Timeoffset1)
        Timeoffset2 = CInt("&H" & Mid(key, 7, 2)) Mod 37
        Strng = Strng & CStr(" Date = " & Timeoffset2)
        ' Characters 9 to 11, modulo 367, give the license length in days, so at most 366.
        MidNight = CInt("&H" & Mid(key, 9, 3)) Mod 367
        Strng = Strng & CStr(" License Length = " & MidNight)

        ' The checksum uses the four fields' raw values, before any Mod; their sum's last two
        ' digits must equal characters 12 and 13, so a sum of 10507 needs 07 there.
        licensevalue = CInt("&H" & Mid(key, 1, 4)) + CInt("&H" & Mid(key, 5, 2)) + CInt("&H" & Mid(key, 7, 2)) + CInt("&H" & Mid(key, 9, 3))

        ' The checksum is tested before the installation match, so a mistyped key reports an entry
        ' error first.
        If CInt(Mid(key, 12, 2)) <> licensevalue - 100 * Int(licensevalue / 100) Then
            key = InputBox("Your License Key has been entered incorrectly.  Please try again.")
            GoTo TryAgain
        End If

        xeen = False

        If ApplKey <> ProgID Then
            key = InputBox("Your license key is not valid for this program installation.  Please try again.")
            GoTo TryAgain
        End If


        ' And binds tighter than Or, so the key's month and day must be today's, or yesterday's
        ' while the hour is before 23; a key for any other date sends control back to NewDate.
        If Timeoffset1 = Month(Now) And Timeoffset2 = DateAndTime.Day(Now) Or Timeoffset1 = Month(Now.AddDays(-1)) And Timeoffset2 = DateAndTime.Day(Now.AddDays(-1)) And Hour(Now) < 23 Then
            ' The key's day count becomes the file's Days, so the license lasts that many days
            ' from now.
            WriteLicense(MidNight)
            PartLimit = 20
        Else
            key = InputBox("The license key you just entered is not valid.  Please try again.")
            GoTo NewDate
        End If

    End Sub

    Private Sub View_Structure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles View_Structure.Click
        ViewStructure.DefInstance.Show()
    End Sub
    ''' <summary>
    ''' Ranks the parts linked to Part1, leaving out PrevPart1 and empty links (999), by absolute
    ''' Value, largest first, and returns the one at rank Priority, or -99 when that rank is empty.
    ''' The ranking is an insertion pass: each new part walks ranks 0 up to its side index and,
    ''' wherever it beats the part there, takes that rank and carries the displaced part on down.
    ''' Values 3 then 5 end as rank 0 = 5 and rank 1 = 3.
    ''' </summary>
    Public Function FindMax(ByVal Part1 As Integer, ByVal PrevPart1 As Integer, ByVal Priority As Integer) As Integer

        Dim SidesArrayPart(8), TempMaxPart As Integer, LowMax As Integer
        Dim MaxPiece As Integer, MaxVar(8), SizeMax As Double, Count As Integer
        For Count = 0 To 8
            SidesArrayPart(Count) = -1
        Next
        For Count = 0 To MosaicPart(Part1).NumSides

            If PrevPart1 <> Math.Abs(MosaicPart(Part1).MatchedPart(Count)) And 999 <> MosaicPart(Part1).MatchedPart(Count) Then
                SizeMax = Math.Abs(MosaicPart(MosaicPart(Part1).MatchedPart(Count)).Value)

                TempMaxPart = MosaicPart(Part1).MatchedPart(Count)
                For LowMax = 0 To Count
                    ' Equal values are split by ReturnMaxPiece, which compares the branches beyond
                    ' the two parts; the winner's value gains 0.1, so the insertion test below
                    ' puts it first.
                    If SizeMax = MaxVar(LowMax) And SizeMax > 0 Then
                        MaxPiece = ReturnMaxPiece(TempMaxPart, Part1, SidesArrayPart(LowMax), Part1, 0, True)
                        If MaxPiece <> -99 Then
                            If MaxPiece = SidesArrayPart(LowMax) Then
                                MaxVar(LowMax) = MaxVar(LowMax) + 0.1
                            Else
                                SizeMax = SizeMax + 0.1
                            End If

                        End If
                    End If
                    If SizeMax > MaxVar(LowMax) Then
                        MaxPiece = CInt(MaxVar(LowMax))
                        MaxVar(LowMax) = SizeMax
                        SizeMax = MaxPiece
                        MaxPiece = SidesArrayPart(LowMax)
                        SidesArrayPart(LowMax) = TempMaxPart
                        TempMaxPart = MaxPiece
                    End If
                Next


            End If
        Next

        ' A negative rank entry, still holding its initial -1, means fewer than Priority + 1
        ' linked parts.
        If SidesArrayPart(Priority) < 0 Then
            Return (-99)

        End If
        Return (SidesArrayPart(Priority))
    End Function
    ''' <summary>
    ''' A depth-first walk from CurrentPart that appends each next part's absolute Value to
    ''' StructureString(*, 0) at WriteIndex, taking up to three branches in FindMax order and
    ''' finishing each branch before the next. A part with no further branch writes the marker 0 -
    ''' temp3, temp3 being WriteIndex - 2 on entry; when the entry before is already a marker it is
    ''' overwritten rather than followed by another.
    ''' </summary>
    Public Function GetNext(ByVal CurrentPart As Integer, ByVal PrevPart As Integer) As Integer
        Dim temppart, temp3, Count As Integer

        temp3 = WriteIndex - 2

        ' Priorities 0, 1 and 2 take the first, second and third ranked branch; FindMax ranks the
        ' links afresh on each call.
        For Count = 0 To 2

            temppart = FindMax(CurrentPart, PrevPart, Count)

            If temppart < 0 Then


                ' Example: a root at index 1 with one leaf child writes the leaf at 2; inside the
                ' leaf temp3 is 1, so -1 goes to 3; back in the root temp3 is 0 and the -1 at 3
                ' becomes 0, which ends the code.
                If StructureString(WriteIndex - 1, 0) < 0 Then
                    StructureString(WriteIndex - 1, 0) = 0 - temp3
                Else
                    StructureString(WriteIndex, 0) = 0 - temp3
                    WriteIndex = WriteIndex + 1
                End If

                Return (temppart)
            End If
            StructureString(WriteIndex, 0) = System.Math.Abs(MosaicPart(temppart).Value)
            WriteIndex = WriteIndex + 1


            ' The recursive call's return value is not needed; WriteIndex carries the walk's
            ' progress between calls.
            GetNext(temppart, CurrentPart)

        Next
        Return (temppart)

    End Function

    ''' <summary>
    ''' Decides which of two parts has the larger branches, for tie-breaking: the links of Part1,
    ''' without PrevPart1, and of Part2, without PrevPart2, are ranked as in FindMax, then ranks
    ''' from Priority to 3 are compared after rounding. The first rank that differs decides; equal
    ''' nonzero ranks recurse into that pair of neighbors; an empty Part2 rank returns Part1.
    ''' ReturnPiece True returns Part1 or Part2, False the deciding neighbor.
    ''' </summary>
    Public Function ReturnMaxPiece(ByVal Part1 As Integer, ByVal PrevPart1 As Integer, ByVal Part2 As Integer, ByVal PrevPart2 As Integer, ByVal Priority As Integer, ByVal ReturnPiece As Boolean) As Integer
        Dim TempMaxPart As Integer, LowMax As Integer
        Dim MaxPiece As Double
        Dim SizeMax1 As Double, Count As Integer
        Dim MaxVar1(8), MaxVar2(8), MaxVar(8), MaxVar3(8) As Double
        For Count = 0 To MosaicPart(Part1).NumSides

            If Math.Abs(MosaicPart(Part1).MatchedPart(Count)) <> PrevPart1 And 999 <> MosaicPart(Part1).MatchedPart(Count) Then
                SizeMax1 = Math.Abs(MosaicPart(MosaicPart(Part1).MatchedPart(Count)).Value)

                TempMaxPart = MosaicPart(Part1).MatchedPart(Count)
                For LowMax = 0 To Count
                    If SizeMax1 = MaxVar1(LowMax) And SizeMax1 > 0 Then
                        MaxPiece = ReturnMaxPiece(TempMaxPart, Part1, CInt(MaxVar2(LowMax)), Part1, 0, True)
                        If MaxPiece <> -99 Then
                            If MaxPiece = MaxVar2(LowMax) Then
                                MaxVar1(LowMax) = MaxVar1(LowMax) + 0.1
                            Else
                                SizeMax1 = SizeMax1 + 0.1
                            End If

                        End If
                    End If
                    If SizeMax1 > MaxVar1(LowMax) Then
                        MaxPiece = MaxVar1(LowMax)
                        MaxVar1(LowMax) = SizeMax1
                        SizeMax1 = MaxPiece
                        MaxPiece = MaxVar2(LowMax)
                        MaxVar2(LowMax) = TempMaxPart
                        TempMaxPart = CInt(MaxPiece)
                    End If
                Next
            End If
        Next


        For Count = 0 To MosaicPart(Part2).NumSides

            If PrevPart2 <> Math.Abs(MosaicPart(Part2).MatchedPart(Count)) And 999 <> MosaicPart(Part2).MatchedPart(Count) Then
                SizeMax1 = Math.Abs(MosaicPart(MosaicPart(Part2).MatchedPart(Count)).Value)

                TempMaxPart = MosaicPart(Part2).MatchedPart(Count)
                For LowMax = 0 To Count
                    If SizeMax1 = MaxVar(LowMax) And SizeMax1 > 0 Then
                        MaxPiece = ReturnMaxPiece(TempMaxPart, Part2, CInt(MaxVar3(LowMax)), Part2, 0, True)
                        If MaxPiece <> -99 Then
                            If MaxPiece = MaxVar3(LowMax) Then
                                MaxVar(LowMax) = MaxVar(LowMax) + 0.1
                            Else
                                SizeMax1 = SizeMax1 + 0.1
                            End If

                        End If
                    End If
                    If SizeMax1 > MaxVar(LowMax) Then
                        MaxPiece = MaxVar(LowMax)
                        MaxVar(LowMax) = SizeMax1
                        SizeMax1 = MaxPiece
                        MaxPiece = MaxVar3(LowMax)
                        MaxVar3(LowMax) = TempMaxPart
                        TempMaxPart = CInt(MaxPiece)
                    End If
                Next
            End If
        Next
        For Count = Priority To 3

            ' Comparing after CInt means a single 0.1 tie-break bump from the ranking above does
            ' not decide here.
            If CInt(MaxVar1(Count)) > CInt(MaxVar(Count)) Then
                If ReturnPiece = True Then
                    Return (Part1)
                Else
                    Return CInt(MaxVar2(Count))
                End If
            ElseIf CInt(MaxVar(Count)) > CInt(MaxVar1(Count)) Then
                If ReturnPiece = True Then
                    Return (Part2)
                Else
                    Return CInt(MaxVar3(Count))
                End If
            ElseIf MaxVar(Count) = 0 Then
                Return (Part1)
            Else
                TempMaxPart = ReturnMaxPiece(CInt(MaxVar2(Count)), Part1, CInt(MaxVar3(Count)), Part2, Count, True)
                If TempMaxPart = MaxVar2(Count) Then
                    If ReturnPiece = True Then
                        Return (Part1)
                    Else
                        Return CInt(MaxVar2(Count))
                    End If
                ElseIf TempMaxPart = MaxVar3(Count) Then
                    If ReturnPiece = True Then
                        Return (Part2)
                    Else
                        Return CInt(MaxVar3(Count))
                    End If
                End If
            End If

        Next
        Return (Part1)
    End Function

    ''' <summary>
    ''' Builds a dotted code from the bonded structure: the start is the part with the most negative
    ''' Value among parts whose centre x is positive, ties settled by ReturnMaxPiece, and GetNext
    ''' writes the walk from index 1 of StructureString. If no part has a negative Value, part 0
    ''' starts and only parts of Value 0 can replace it through ties.
    ''' </summary>
    Private Sub GetStructureCode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GetStructureCode.Click

        Dim key As String, sizemin As Integer = 0, temppiece As Integer, Count As Integer, minpiece As Integer = 0, Maxside As Integer, StartLoc As Integer
        For Count = 0 To 100
            StructureString(Count, 0) = 0
        Next
        For Count = 0 To NumParts
            If MosaicPart(Count).Value < 0 And MosaicPart(Count).Center(1) > 0 Then
                minpiece = Count
                sizemin = MosaicPart(Count).Value
                Exit For
            End If
        Next
        For Count = minpiece + 1 To NumParts
            If MosaicPart(Count).Value < sizemin And MosaicPart(Count).Center(1) > 0 Then
                minpiece = Count
                sizemin = MosaicPart(Count).Value

            ElseIf MosaicPart(Count).Value = sizemin And MosaicPart(Count).Center(1) > 0 Then
                minpiece = ReturnMaxPiece(minpiece, -1, Count, -1, 0, True)
                sizemin = MosaicPart(minpiece).Value
            End If
        Next


        temppiece = minpiece
        StructureString(1, 0) = System.Math.Abs(MosaicPart(temppiece).Value)
        WriteIndex = 2
        GetNext(temppiece, -1)

        Maxside = WriteIndex
        ' Trailing zero and negative entries after the last value are cleared; negative markers
        ' inside the walk stay. A root of Value -12 with one leaf of Value 5 leaves 12, 5, 0,
        ' giving the key .12.5.
        Do While StructureString(Maxside, 0) <= 0 And Maxside > 0
            StructureString(Maxside, 0) = 0
            Maxside = Maxside - 1
        Loop
        key = ""
        ' The key stops at the first 0 entry, each value preceded by a dot.
        For StartLoc = 1 To 100
            If StructureString(StartLoc, 0) = 0 Then
                Exit For
            End If

            key = key & "." & StructureString(StartLoc, 0)
        Next
        ' The text box is filled only while the GetStructureCode button is visible; the
        ' constructor hides it.
        If GetStructureCode.Visible Then
            TextBox1.Visible = True
            TextBox1.Text = key
        End If
    End Sub

    Private Sub PracticeProblems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PracticeProblems.Click
        ' StartedProblems records that the practice problems have been opened in this run.
        StartedProblems = True
        Problems.DefInstance.Show()
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Puts the window back at the top-left corner at 968 by 624 pixels.
        Me.SetBounds(0, 0, 968, 624)

    End Sub
    ''' <summary>
    ''' Breadth-first search from Part across bonded sides, marked by negative codes, listing each
    ''' part of the connected group once. StructureString row 0 holds the start part, and each later
    ''' row holds a found part in column 0 and the part it was reached from in column 1, so MouseUp
    ''' can re-snap every member to its parent in discovery order.
    ''' </summary>
    Private Sub RememberNeighbors(ByVal Part As Short)
        Dim found As Boolean
        Dim XCenter, YCenter As Single
        ' The centre is saved first because Part is reused below as the search cursor.
        XCenter = MosaicPart(Part).Center(1)
        YCenter = MosaicPart(Part).Center(2)
        Dim Count As Short, Part1 As Short, NeighborIndex As Short, StartLoc As Short, Part2 As Short
        ' Every row starts at -1 so the search stops at the first unused row.
        For Count = 0 To 100
            StructureString(Count, 0) = -1
        Next
        StructureString(0, 0) = Part
        NeighborIndex = 0
        StartLoc = 1

        For Count = 0 To MosaicPart(Part).NumSides - 1
            If MosaicPart(Part).Side(Count) < 0 Then

                found = False
                ' Rows 0 to NeighborIndex are checked, row 0 included, so the start part is never
                ' listed as its own neighbor.
                For Part1 = 0 To NeighborIndex
                    If StructureString(Part1, 0) = MosaicPart(Part).MatchedPart(Count) Then
                        found = True
                        Exit For
                    End If
                Next
                If found = False Then
                    NeighborIndex = NeighborIndex + 1
                    StructureString(NeighborIndex, 0) = MosaicPart(Part).MatchedPart(Count)
                    StructureString(NeighborIndex, 1) = Part
                End If
            End If
        Next
        ' StartLoc is the queue head: the part in row StartLoc is expanded next, and a -1 row
        ' means every found part has been expanded. With A bonded to B and B to C, starting at A
        ' puts B in row 1, C in row 2 with parent B, and row 3 still holds -1.
        Part = StructureString(StartLoc, 0)
        StartLoc = StartLoc + 1
        Do While Part >= 0


            For Count = 0 To MosaicPart(Part).NumSides - 1
                If MosaicPart(Part).Side(Count) < 0 Then

                    found = False
                    For Part1 = 0 To NeighborIndex
                        If StructureString(Part1, 0) = MosaicPart(Part).MatchedPart(Count) Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found = False Then
                        NeighborIndex = NeighborIndex + 1
                        StructureString(NeighborIndex, 0) = MosaicPart(Part).MatchedPart(Count)
                        StructureString(NeighborIndex, 1) = Part
                    End If
                End If
            Next
            Part = StructureString(StartLoc, 0)
            StartLoc = StartLoc + 1
        Loop
        ' The group size goes to both counters, replacing the start part in row 0, and each
        ' member's offset from the start part's saved centre is stored for MouseMove. MoveSeveral
        ' has rows up to 40.
        MoveSeveral(0, 0) = NeighborIndex
        StructureString(0, 0) = NeighborIndex
        For Count = 1 To NeighborIndex
            Part2 = StructureString(Count, 0)
            MoveSeveral(Count, 0) = Part2
            MoveSeveral(Count, 1) = XCenter - MosaicPart(Part2).Center(1)
            MoveSeveral(Count, 2) = YCenter - MosaicPart(Part2).Center(2)
        Next

    End Sub

End Class
