''' <summary>
''' Loads problem records from Problems.dat in the working directory, tracks which compounds of
''' which problems the user has solved, and shows the chosen spectrum image under the Form1 window
''' with a drag-to-zoom inset. The constructor calls ReadProblems, which fills the global Problem
''' array, NumberOfProblems and SolvedProblems; NextProblem then picks a problem, sets the colours
''' and visibility of the selectors and loads the images that Paint draws. CheckIt builds a
''' dot-separated answer string from the global MosaicPart graph: it picks a starting part, and
''' GetNext walks outward recursively, using FindMax and ReturnMaxPiece to order each part's
''' neighbours by absolute Value and writing into the global StructureString at WriteIndex. A string
''' equal to the stored answer marks SolvedProblems and, when SaveSolved is on, writes the whole
''' table to a per-name file. CurrentProblem, CurrentSpec, SpecImage and the mouse fields are shared
''' state that the handlers set before they call Refresh.
''' </summary>
Public Class Problems

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Double buffering with user painting keeps the frequent redraws smooth, since every
        ' MouseMove invalidates the form while a selection rectangle is dragged.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
        Top = 0
        Left = 201
        Dim i As Int16
        ' Prepares entries 0 through 99 of the global Problem array before ReadProblems fills them
        ' with FileGet.
        For i = 0 To 99
            Problem(i).Initialize()
        Next i
        Dim pt As Point
        pt.X = 10
        pt.Y = 10
        Dim theHeight As Integer
        ' Form1Height is the height of the screen that contains point (10,10) minus 615; for a
        ' 1080-pixel screen that gives 465, so Form1 covers rows 0 to 465 and NextProblem puts
        ' this form at Y 465 with height 592.
        theHeight = (Screen.GetBounds(pt).Height)
        Form1Height = theHeight - 615

        ' ReadProblems has to run first because NextProblem relies on NumberOfProblems and
        ' SolvedProblems. With ReDrawProblem already True, the tProbNum.Text assignment inside
        ' NextProblem can raise tProbNum_TextChanged, which re-enters NextProblem for the same
        ' number with ShowIfSolved set.
        ReadProblems()
        CurrentProblem = 0
        ReDrawProblem = True
        NextProblem(0)
        ReDrawProblem = True
        ' With ShowIfSolved False, the Next and back buttons skip problems whose compounds are all
        ' solved.
        ShowIfSolved = False
        'Add any initialization after the InitializeComponent() call

    End Sub

    Shared FormDefInstance As Problems
    Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Shared instance that is created on first use and created again once the previous form has
    ''' been disposed, so callers always get a live form.
    ''' </summary>
    Public Shared Property DefInstance() As Problems
        Get
            If FormDefInstance Is Nothing OrElse FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                FormDefInstance = New Problems()
                m_InitializingDefInstance = False
            End If
            DefInstance = FormDefInstance
        End Get
        Set(ByVal Value As Problems)
            FormDefInstance = Value
        End Set
    End Property
    ''' <summary>
    ''' Index into the global Problem array; it runs from 0 to NumberOfProblems, which is the last
    ''' filled index, not a count.
    ''' </summary>
    Private CurrentProblem As Int16
    ''' <summary>
    ''' Compound index from 0 to 4, matching selectors A to E and the second index of the
    ''' per-compound name, formula and answer arrays.
    ''' </summary>
    Private CurrentSpec As Int16
    Private NumberOfProblems As Int16
    ''' <summary>
    ''' Client coordinates of the press and release of a drag; Paint swaps them so that the Down
    ''' pair ends up as the top-left corner.
    ''' </summary>
    Private XDown As Int32
    Private YDown As Int32
    Private XUp As Int32
    Private YUp As Int32
    ''' <summary>
    ''' Latest mouse position, used as the moving corner of the rubber-band rectangle while Moving
    ''' is True.
    ''' </summary>
    Private X As Int32
    Private Y As Int32
    ''' <summary>
    ''' Spectrum picture stretched across the lower part of the form; Paint reads its size on every
    ''' repaint, so it must be loaded before the first paint.
    ''' </summary>
    Private SpecImage As Image
    Private RxnImage As Image
    ''' <summary>
    ''' False when the name dialog returned the fixed string checked in ReadProblems; then solved
    ''' states are neither loaded nor saved.
    ''' </summary>
    Private SaveSolved As Boolean
    ''' <summary>
    ''' Gate for tProbNum_TextChanged, so that text set while the form is being built is not treated
    ''' as a typed problem number.
    ''' </summary>
    Dim ReDrawProblem As Boolean = False
    ''' <summary>
    ''' When True, NextProblem shows the given problem even if every compound is solved, instead of
    ''' moving on to the next unsolved one.
    ''' </summary>
    Dim ShowIfSolved As Boolean
    Private Moving As Boolean
    ''' <summary>
    ''' Set on mouse release so Paint draws the enlarged inset; every spectrum or compound change
    ''' clears it because the stored selection belongs to the previous image.
    ''' </summary>
    Private Zoomed As Boolean
    Private Form1Height As Int32
    ''' <summary>
    ''' Solved flags indexed by problem (0 to 100) and compound (0 to 5); it is written and read as
    ''' one block, so its shape is also the layout of the .NMRMosaic file.
    ''' </summary>
    Dim SolvedProblems(100, 5) As Boolean

    ''' <summary>
    ''' Shows only the spectrum selectors whose file name for compound 0 is non-empty, then loads
    ''' the first available one in the order HNMR, CNMR, IR, MassSpec; if none is available,
    ''' SpecImage keeps the previous image.
    ''' </summary>
    Private Sub A_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles A.Click
        If Problem(CurrentProblem).CNMR_Name(0) <> "" Then
            CNMR.Visible = True
        Else
            CNMR.Visible = False
        End If
        If Problem(CurrentProblem).HNMR_Name(0) <> "" Then
            HNMR.Visible = True
        Else
            HNMR.Visible = False
        End If
        If Problem(CurrentProblem).IR_Name(0) <> "" Then
            IR.Visible = True
        Else
            IR.Visible = False
        End If
        If Problem(CurrentProblem).MS_Name(0) <> "" Then
            MassSpec.Visible = True
        Else
            MassSpec.Visible = False
        End If
        If HNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).HNMR_Name(0)) _
        Else If CNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).CNMR_Name(0)) _
        Else If IR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).IR_Name(0)) _
        Else If MassSpec.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).MS_Name(0))
        MolForm.Text = Problem(CurrentProblem).MolFormula(0)
        CurrentSpec = 0
        SpecName.Text = "Compound A"
        ' Re-shows Form1 in the top band of the screen, 1000 pixels wide and Form1Height tall,
        ' above this form.
        Form1.DefInstance.SetBounds(0, 0, 1000, Form1Height)
        Form1.DefInstance.Show()
        Zoomed = False
        Refresh()
    End Sub

    ''' <summary>
    ''' Same steps as A_Click for compound 1; CurrentSpec is set first because every lookup below
    ''' indexes with it.
    ''' </summary>
    Private Sub B_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B.Click
        CurrentSpec = 1

        If Problem(CurrentProblem).CNMR_Name(CurrentSpec) <> "" Then
            CNMR.Visible = True
        Else
            CNMR.Visible = False
        End If
        If Problem(CurrentProblem).HNMR_Name(CurrentSpec) <> "" Then
            HNMR.Visible = True
        Else
            HNMR.Visible = False
        End If
        If Problem(CurrentProblem).IR_Name(CurrentSpec) <> "" Then
            IR.Visible = True
        Else
            IR.Visible = False
        End If
        If Problem(CurrentProblem).MS_Name(CurrentSpec) <> "" Then
            MassSpec.Visible = True
        Else
            MassSpec.Visible = False
        End If
        If HNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).HNMR_Name(CurrentSpec)) _
        Else If CNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).CNMR_Name(CurrentSpec)) _
        Else If IR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).IR_Name(CurrentSpec)) _
        Else If MassSpec.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).MS_Name(CurrentSpec))
        MolForm.Text = Problem(CurrentProblem).MolFormula(CurrentSpec)
        SpecName.Text = "Compound B"
        Form1.DefInstance.SetBounds(0, 0, 1000, Form1Height)
        Form1.DefInstance.Show()
        Zoomed = False
        Refresh()
    End Sub

    ''' <summary>
    ''' Same steps for compound 2; here the repaint happens before Form1 is resized and shown.
    ''' </summary>
    Private Sub C_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C.Click
        CurrentSpec = 2
        If Problem(CurrentProblem).CNMR_Name(CurrentSpec) <> "" Then
            CNMR.Visible = True
        Else
            CNMR.Visible = False
        End If
        If Problem(CurrentProblem).HNMR_Name(CurrentSpec) <> "" Then
            HNMR.Visible = True
        Else
            HNMR.Visible = False
        End If
        If Problem(CurrentProblem).IR_Name(CurrentSpec) <> "" Then
            IR.Visible = True
        Else
            IR.Visible = False
        End If
        If Problem(CurrentProblem).MS_Name(CurrentSpec) <> "" Then
            MassSpec.Visible = True
        Else
            MassSpec.Visible = False
        End If
        If HNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).HNMR_Name(CurrentSpec)) _
        Else If CNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).CNMR_Name(CurrentSpec)) _
        Else If IR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).IR_Name(CurrentSpec)) _
        Else If MassSpec.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).MS_Name(CurrentSpec))
        MolForm.Text = Problem(CurrentProblem).MolFormula(CurrentSpec)
        SpecName.Text = "Compound C"
        Zoomed = False
        Refresh()
        Form1.DefInstance.SetBounds(0, 0, 1000, Form1Height)
        Form1.DefInstance.Show()
    End Sub

    ''' <summary>
    ''' Same steps for compound 3.
    ''' </summary>
    Private Sub D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles D.Click
        CurrentSpec = 3
        If Problem(CurrentProblem).CNMR_Name(CurrentSpec) <> "" Then
            CNMR.Visible = True
        Else
            CNMR.Visible = False
        End If
        If Problem(CurrentProblem).HNMR_Name(CurrentSpec) <> "" Then
            HNMR.Visible = True
        Else
            HNMR.Visible = False
        End If
        If Problem(CurrentProblem).IR_Name(CurrentSpec) <> "" Then
            IR.Visible = True
        Else
            IR.Visible = False
        End If
        If Problem(CurrentProblem).MS_Name(CurrentSpec) <> "" Then
            MassSpec.Visible = True
        Else
            MassSpec.Visible = False
        End If
        If HNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).HNMR_Name(CurrentSpec)) _
        Else If CNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).CNMR_Name(CurrentSpec)) _
        Else If IR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).IR_Name(CurrentSpec)) _
        Else If MassSpec.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).MS_Name(CurrentSpec))
        MolForm.Text = Problem(CurrentProblem).MolFormula(CurrentSpec)
        SpecName.Text = "Compound D"
        Form1.DefInstance.SetBounds(0, 0, 1000, Form1Height)
        Form1.DefInstance.Show()
        Zoomed = False
        Refresh()
    End Sub

    ''' <summary>
    ''' Same steps for compound 4.
    ''' </summary>
    Private Sub E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles E.Click
        CurrentSpec = 4
        If Problem(CurrentProblem).CNMR_Name(CurrentSpec) <> "" Then
            CNMR.Visible = True
        Else
            CNMR.Visible = False
        End If
        If Problem(CurrentProblem).HNMR_Name(CurrentSpec) <> "" Then
            HNMR.Visible = True
        Else
            HNMR.Visible = False
        End If
        If Problem(CurrentProblem).IR_Name(CurrentSpec) <> "" Then
            IR.Visible = True
        Else
            IR.Visible = False
        End If
        If Problem(CurrentProblem).MS_Name(CurrentSpec) <> "" Then
            MassSpec.Visible = True
        Else
            MassSpec.Visible = False
        End If
        If HNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).HNMR_Name(CurrentSpec)) _
        Else If CNMR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).CNMR_Name(CurrentSpec)) _
        Else If IR.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).IR_Name(CurrentSpec)) _
        Else If MassSpec.Visible = True Then SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).MS_Name(CurrentSpec))
        MolForm.Text = Problem(CurrentProblem).MolFormula(CurrentSpec)
        SpecName.Text = "Compound E"
        Form1.DefInstance.SetBounds(0, 0, 1000, Form1Height)
        Form1.DefInstance.Show()
        Zoomed = False
        Refresh()
    End Sub

    ''' <summary>
    ''' The selector is only visible when HNMR_Name for this compound is non-empty, so a click
    ''' always hands FromFile a file name; the zoom is cleared because its selection was made on
    ''' another image.
    ''' </summary>
    Private Sub HNMR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HNMR.Click
        SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).HNMR_Name(CurrentSpec))
        Zoomed = False
        Refresh()
    End Sub

    Private Sub IR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IR.Click
        SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).IR_Name(CurrentSpec))
        Zoomed = False
        Refresh()
    End Sub

    Private Sub CNMR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CNMR.Click
        SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).CNMR_Name(CurrentSpec))
        Zoomed = False
        Refresh()
    End Sub

    Private Sub MassSpec_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MassSpec.Click
        SpecImage = System.Drawing.Image.FromFile(Problem(CurrentProblem).MS_Name(CurrentSpec))
        Zoomed = False
        Refresh()
    End Sub

    ''' <summary>
    ''' Wraps past the last index: with NumberOfProblems 9, moving from 9 gives 10, which is at
    ''' least 10, so it becomes 0; NextProblem may then move further forward past solved problems.
    ''' </summary>
    Private Sub NextProb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextProb.Click
        CurrentProblem += 1
        If CurrentProblem >= NumberOfProblems + 1 Then CurrentProblem = 0
        NextProblem(CurrentProblem)
    End Sub

    Private Sub CheckIt_Click(ByVal sender As System.Object, ByVal f As System.EventArgs) Handles CheckIt.Click
        Dim Strng As String, part1, FinalPart1, MinValue, Piece, j As Int32
        ' Clears column 0 of rows 0 to 100, so rows left over from an earlier check cannot end up
        ' in the new answer string.
        For Piece = 0 To 100
            StructureString(Piece, 0) = 0
        Next Piece
        ' The first part with a negative Value and a positive Center(1) becomes the starting
        ' candidate; if there is none, FinalPart1 and MinValue stay 0 and the walk starts at part
        ' 0.
        For Piece = 0 To NumParts
            If MosaicPart(Piece).Value < 0 And MosaicPart(Piece).Center(1) > 0 Then
                FinalPart1 = Piece
                MinValue = MosaicPart(Piece).Value
                Exit For
            End If
        Next Piece
        ' Keeps the most negative qualifying Value; on a tie, ReturnMaxPiece compares the two
        ' parts' neighbours and keeps whichever part has the larger one, and on a full tie it
        ' returns the earlier part.
        For Piece = FinalPart1 + 1 To NumParts
            If MosaicPart(Piece).Value < MinValue And MosaicPart(Piece).Center(1) > 0 Then
                FinalPart1 = Piece
                MinValue = MosaicPart(Piece).Value
            ElseIf MosaicPart(Piece).Value = MinValue And MosaicPart(Piece).Center(1) > 0 Then
                FinalPart1 = ReturnMaxPiece(FinalPart1, -1, Piece, -1, 0, True)
                MinValue = MosaicPart(FinalPart1).Value
            End If
        Next Piece
        part1 = FinalPart1
        ' Row 1 holds the starting part's absolute Value; GetNext appends from row 2 onward,
        ' writing negative end markers where a branch stops.
        StructureString(1, 0) = Math.Abs(MosaicPart(part1).Value)
        WriteIndex = 2
        GetNext(part1, -1)
        Do While StructureString(j, 0) <= 0 And j > 0
            StructureString(j, 0) = 0
            j = j - 1
        Loop
        Strng = ""
        ' Joins rows from 1 until the first zero, each with a leading dot; rows 3, 2, -2, 0
        ' produce ".3.2.-2", which must equal the stored answer exactly.
        For j = 1 To 100
            If StructureString(j, 0) = 0 Then Exit For
            Strng = Strng & "." & StructureString(j, 0)
        Next j
        If Strng = Problem(CurrentProblem).Answer(CurrentSpec) Then
            Globals.Strng = "Congratulations! You have solved this spectrum!"
            OKMessage.DefInstance.ShowDialog()
            ' Records the solve for the current compound and gives its selector the same solved
            ' colours that NextProblem uses.
            Select Case CurrentSpec
                Case 0
                    A.BackColor = Color.Honeydew
                    A.ForeColor = Color.PaleGreen
                    SolvedProblems(CurrentProblem, 0) = True
                Case 1
                    B.BackColor = Color.Honeydew
                    B.ForeColor = Color.PaleGreen
                    SolvedProblems(CurrentProblem, 1) = True
                Case 2
                    SolvedProblems(CurrentProblem, 2) = True
                    C.BackColor = Color.Honeydew
                    C.ForeColor = Color.PaleGreen
                Case 3
                    SolvedProblems(CurrentProblem, 3) = True
                    D.BackColor = Color.Honeydew
                    D.ForeColor = Color.PaleGreen
                Case 4
                    SolvedProblems(CurrentProblem, 4) = True
                    E.BackColor = Color.Honeydew
                    E.ForeColor = Color.PaleGreen
            End Select
            ' Writes the whole solved table to the per-name file in the root of drive C that
            ' ReadProblems reads at startup, reusing file number 1, which is free because
            ' ReadProblems closed it.
            If SaveSolved Then
                FileOpen(1, "c:\" & sYourName & ".NMRMosaic", OpenMode.Binary)
                FilePut(1, SolvedProblems)
                FileClose(1)
            End If
        Else
            Globals.Strng = "Sorry, this structure is not correct. Check that 1) all the NMR peaks are used, 2)" _
            & " the peak multiplicity matches the neighbor hydrogens, and 3) the chemical shifts are correct."
            OKMessage.DefInstance.ShowDialog()
        End If


    End Sub

    ''' <summary>
    ''' Reads records with FileGet one after another until a read throws, which ends the loop at the
    ''' end of the file. Dir yields only the file name, so the open relies on the current directory
    ''' being the one that was searched.
    ''' </summary>
    Private Sub ReadProblems()
        Dim i, j As Int16, n, t As String
        t = CurDir()

        FileOpen(1, Dir(t & "\Problems.dat"), OpenMode.Binary)

        n = 0
        Do
            Try
                FileGet(1, Problem(n))
            Catch ex As Exception
                Exit Do
            End Try
            n = n + 1
        Loop
        FileClose(1)

        ' NumberOfProblems becomes the index of the last record before the first empty Answer(0);
        ' with records 0 to 11 filled it is 11. If no empty entry is found in 0 to 100 it stays 0.
        For i = 0 To 100
            If Problem(i).Answer(0) = "" Then
                NumberOfProblems = i - 1
                Exit For
            End If
        Next i
        ' The dialog sets the global sYourName, which names the progress file below.
        YourName.DefInstance.ShowDialog()
        If sYourName = "!)@(#*$&%^" Then
            SaveSolved = False
            Exit Sub
        Else
            SaveSolved = True
        End If
        ' A missing or unreadable progress file leaves every flag False, so a new name starts with
        ' nothing solved.
        Try
            FileOpen(1, "c:\" & sYourName & ".NMRMosaic", OpenMode.Binary, OpenAccess.Read)
        Catch ex As Exception
            For i = 0 To 100
                For j = 0 To 5
                    SolvedProblems(i, j) = False
                Next j
            Next i
            Exit Sub
        End Try
        ' A failed or short read is ignored, leaving whatever FileGet had filled in.
        Try
            FileGet(1, SolvedProblems)
        Catch ex As Exception
        End Try

        FileClose(1)
    End Sub

    ''' <summary>
    ''' Starting at Number, moves forward to the first problem that has an unsolved compound, unless
    ''' ShowIfSolved forces Number itself. The first time it runs past the last index it wraps to 0
    ''' and sets AllSolved; any unsolved compound clears AllSolved and stops the loop, so a second
    ''' overrun means a full pass found nothing. Example: NumberOfProblems 2, start 1, all solved: 1
    ''' and 2 are skipped, it wraps to 0, skips 0 to 2, then shows the message and returns without
    ''' changing the display.
    ''' </summary>
    Public Sub NextProblem(ByVal Number As Int16)
        Dim ContinueLoop, AllSolved As Boolean, i As Int32

        ContinueLoop = True
        AllSolved = False
        Do
            If Number > NumberOfProblems And AllSolved = True Then
                Globals.Strng = "Congratulations!  You have solved ALL the problems!  That makes you an NMR Genius!"
                OKMessage.DefInstance.ShowDialog()
                Exit Sub
            ElseIf Number > NumberOfProblems And AllSolved = False Then
                AllSolved = True
                Number = 0
                CurrentProblem = 0
            End If
            ' A compound exists only when its answer is non-empty; existing ones are coloured
            ' solved (Honeydew) or unsolved (Yellow), and any unsolved one ends the search on this
            ' problem.
            If Problem(Number).Answer(0) <> "" Then
                A.Visible = True
                If SolvedProblems(Number, 0) = True Then
                    A.BackColor = Color.Honeydew
                    A.ForeColor = Color.PaleGreen
                Else
                    A.BackColor = Color.Yellow
                    A.ForeColor = Color.Black
                    ContinueLoop = False
                    AllSolved = False
                End If
            Else
                A.Visible = False
            End If
            If Problem(Number).Answer(1) <> "" Then
                B.Visible = True
                If SolvedProblems(Number, 1) = True Then
                    B.BackColor = Color.Honeydew
                    B.ForeColor = Color.PaleGreen
                Else
                    B.BackColor = Color.Yellow
                    B.ForeColor = Color.Black
                    ContinueLoop = False
                    AllSolved = False
                End If
            Else
                B.Visible = False
            End If
            If Problem(Number).Answer(2) <> "" Then
                C.Visible = True
                If SolvedProblems(Number, 2) = True Then
                    C.BackColor = Color.Honeydew
                    C.ForeColor = Color.PaleGreen
                Else
                    C.BackColor = Color.Yellow
                    C.ForeColor = Color.Black
                    ContinueLoop = False
                    AllSolved = False
                End If
            Else
                C.Visible = False
            End If
            If Problem(Number).Answer(3) <> "" Then
                D.Visible = True
                If SolvedProblems(Number, 3) = True Then
                    D.BackColor = Color.Honeydew
                    D.ForeColor = Color.PaleGreen
                Else
                    D.BackColor = Color.Yellow
                    D.ForeColor = Color.Black
                    ContinueLoop = False
                    AllSolved = False
                End If
            Else
                D.Visible = False
            End If
            If Problem(Number).Answer(4) <> "" Then
                E.Visible = True
                If SolvedProblems(Number, 4) = True Then
                    E.BackColor = Color.Honeydew
                    E.ForeColor = Color.PaleGreen
                Else
                    E.BackColor = Color.Yellow
                    E.ForeColor = Color.Black
                    ContinueLoop = False
                    AllSolved = False
                End If
            Else
                E.Visible = False
            End If
            ' Moves on only when every compound shown is already solved and the caller did not ask
            ' for this specific problem.
            If ContinueLoop = True And ShowIfSolved = False Then Number += 1
        Loop Until ContinueLoop = False Or ShowIfSolved = True

        CurrentProblem = Number

        ' The compound shown first is the lowest index with a non-empty HNMR_Name; if there is
        ' none, CurrentSpec keeps its previous value.
        For i = 0 To 4
            If Problem(Number).HNMR_Name(i) <> "" Then
                CurrentSpec = i
                Exit For
            End If
        Next i

        If Problem(Number).CNMR_Name(CurrentSpec) <> "" Then
            CNMR.Visible = True
        Else
            CNMR.Visible = False
        End If
        If Problem(Number).HNMR_Name(CurrentSpec) <> "" Then
            HNMR.Visible = True
        Else
            HNMR.Visible = False
        End If
        If Problem(Number).IR_Name(CurrentSpec) <> "" Then
            IR.Visible = True
        Else
            IR.Visible = False
        End If
        If Problem(Number).MS_Name(CurrentSpec) <> "" Then
            MassSpec.Visible = True
        Else
            MassSpec.Visible = False
        End If
        Form1.DefInstance.SetBounds(0, 0, 1000, Form1Height)

        ' A missing or unreadable HNMR file falls back to FileError.bmp in the current directory,
        ' so Paint always has an image.
        Try
            SpecImage = System.Drawing.Image.FromFile(Problem(Number).HNMR_Name(CurrentSpec))
        Catch
            SpecImage = System.Drawing.Image.FromFile("FileError.bmp")
        End Try


        Select Case CurrentSpec
            Case 0
                SpecName.Text = "Compound A"
            Case 1
                SpecName.Text = "Compound B"
            Case 2
                SpecName.Text = "Compound C"
            Case 3
                SpecName.Text = "Compound D"
            Case 4
                SpecName.Text = "Compound E"
        End Select

        ' Assigning the text raises tProbNum_TextChanged whenever the value changes; ReDrawProblem
        ' is set True at the end so later edits by the user are acted on.
        tProbNum.Text = Number
        ' NoRxn.bmp stands in when the problem has no reaction image, because Paint draws RxnImage
        ' unconditionally.
        If Problem(Number).ReactionImage <> "" Then
            RxnImage = System.Drawing.Image.FromFile(Problem(Number).ReactionImage)
        Else
            RxnImage = System.Drawing.Image.FromFile("NoRxn.bmp")
        End If
        MolForm.Text = Problem(Number).MolFormula(CurrentSpec)
        Zoomed = False
        Me.Show()
        ' Places this form directly below Form1, starting at Y = Form1Height, 1000 wide and 592
        ' tall.
        Me.SetBounds(0, Form1Height, 1000, 592)
        Me.Refresh()
        ReDrawProblem = True
    End Sub



    ''' <summary>
    ''' Stores the pointer and repaints on every move; Paint uses X and Y only while Moving is True.
    ''' </summary>
    Private Sub Problems_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        X = e.X
        Y = e.Y
        Invalidate()
    End Sub

    ''' <summary>
    ''' Ends the drag and requests the inset; Paint decides whether the selection is large enough to
    ''' show.
    ''' </summary>
    Private Sub Problems_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        XUp = e.X : YUp = e.Y
        Moving = False
        Zoomed = True
        Me.Refresh()
    End Sub

    Private Sub Problems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        XDown = e.X : YDown = e.Y
        Moving = True
    End Sub

    ''' <summary>
    ''' Stretches SpecImage into the band from Y 150 with height HeightForm - 190, draws RxnImage at
    ''' (500, 35), draws the drag rectangle while Moving, and after a release maps the selection
    ''' back into image pixels for the inset.
    ''' </summary>
    Private Sub Problems_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim WidthForm, HeightForm, WidthSpec, HeightSpec As Int32
        Dim RatioW, RatioH, Temp, ZoomWidth, ZoomHeight As Double, PixelY, PixelX, GrabX, GrabY, Hold As Int32

        WidthForm = Size.Width : HeightForm = Size.Height
        WidthSpec = SpecImage.Width : HeightSpec = SpecImage.Height

        ' Screen-to-image scale factors: a form 1000 wide over a 2000-pixel-wide image gives
        ' RatioW 0.5, so a selection 100 screen pixels wide grabs 200 image pixels.
        RatioW = WidthForm / WidthSpec
        RatioH = (HeightForm - 150) / HeightSpec

        e.Graphics.DrawImage(SpecImage, 0, 150, WidthForm, HeightForm - 190)

        e.Graphics.DrawImage(RxnImage, 500, 35)

        ' Correction factor for the vertical mapping: with HeightForm 592, Temp is 552 / 592,
        ' about 0.932.
        Temp = (HeightForm - 40) / HeightForm

        If Moving Then
            e.Graphics.DrawRectangle(Pens.Black, XDown, YDown, X - XDown, Y - YDown)
        End If

        Dim ProbDraw As Rectangle
        Dim ProbGrab As Rectangle
        Dim U As GraphicsUnit

        If Zoomed And Not Moving Then
            ' Each single-line If makes the whole swap conditional, and it rewrites the fields, so
            ' a drag made up or to the left is stored top-left first.
            If XDown > XUp Then Hold = XDown : XDown = XUp : XUp = Hold
            If YDown > YUp Then Hold = YDown : YDown = YUp : YUp = Hold

            ZoomWidth = XUp - XDown
            ZoomHeight = YUp - YDown
            GrabX = XDown
            GrabY = YDown
            PixelX = ZoomWidth / RatioW
            PixelY = ZoomHeight / RatioH
            GrabX = GrabX / RatioW
            ' Divides by Temp, removes the 150-pixel band above the spectrum and scales by RatioH;
            ' with HeightForm 592, an 884-pixel-tall image (RatioH 0.5) and YDown 300, this gives
            ' about (321.7 - 150) / 0.5, which is 343.
            GrabY = (GrabY / Temp - 150) / RatioH

            ' The inset fills the top-left corner, 20 percent of the form width by 60 percent of
            ' its height, with the grabbed region stretched into it.
            ProbDraw = New Rectangle(5, 5, CInt(0.2 * WidthForm), CInt(0.6 * HeightForm))
            ProbGrab = New Rectangle(GrabX, GrabY, PixelX, PixelY)
            U = GraphicsUnit.Pixel

            ' Selections of 5 pixels or less in either direction, such as a plain click, set
            ' Zoomed but draw no inset.
            If Math.Abs(YUp - YDown) > 5 And Math.Abs(XUp - XDown) > 5 Then
                e.Graphics.DrawImage(SpecImage, ProbDraw, ProbGrab, U)
                e.Graphics.DrawRectangle(Pens.Black, 5, 5, CInt(0.2 * WidthForm), CInt(0.6 * HeightForm))
            End If
        End If
    End Sub

    Public Function FindMax(ByVal Part1 As Int32, ByVal PrevPart1 As Int32, ByVal Priority As Int32) As Int32
        Dim Hold(8) As Int32, MatchValue As Int32, Max As Double, HoldMax2(8) As Double, Polygon, i, place As Int32
        'Function to find the largest neighbor of Part. Arguments are 1) Part1: current part, 2) PrevPart1: the previous part, and 3) Priority for the
        'maximum: Priority=1 find the biggest neighbor, Priority=2 find the second biggest neighbor, Priority=3 find the third biggest neighbor.
        'Returns -99 if no 1st, 2nd or 3rd priority maximum can be found. Returns Part2 if can find the 1st, 2nd max, or 3rd max.
        For i = 0 To 8
            ' -1 marks an empty rank slot, which makes the function return -99. HoldMax2 starts at
            ' 0, so a neighbour whose absolute Value is 0 never takes a slot.
            Hold(i) = -1
        Next

        ' Builds a descending list of neighbours: each neighbour bubbles through the slots,
        ' swapping with any smaller entry and carrying the displaced one down. Hold(Priority) is
        ' returned directly, so Priority 0 is the largest, as GetNext's Rank 0 uses it.
        For Polygon = 0 To MosaicPart(Part1).NumSides
            ' Skips the side leading back to PrevPart1 (compared by absolute value) and sides
            ' whose MatchedPart is 999.
            If PrevPart1 <> Math.Abs(MosaicPart(Part1).MatchedPart(Polygon)) And MosaicPart(Part1).MatchedPart(Polygon) <> 999 Then
                Max = Math.Abs(MosaicPart(MosaicPart(Part1).MatchedPart(Polygon)).Value)
                place = MosaicPart(Part1).MatchedPart(Polygon)
                For i = 0 To Polygon
                    ' On an equal Value, ReturnMaxPiece compares the two tied parts' own
                    ' neighbours, and the winner gains 0.1 so that it sorts ahead; 4 against 4
                    ' becomes 4.1 against 4.
                    If Max = HoldMax2(i) And Max > 0 Then
                        MatchValue = ReturnMaxPiece(place, Part1, Hold(i), Part1, 0, True)
                        If MatchValue <> -99 Then
                            If MatchValue = Hold(i) Then
                                HoldMax2(i) = HoldMax2(i) + 0.1
                            Else
                                Max = Max + 0.1
                            End If
                        End If
                    End If
                    ' Insertion step: with slots 5 and 3 and a new 4, slot 1 becomes 4 and the 3
                    ' is carried on to slot 2.
                    If Max > HoldMax2(i) Then
                        MatchValue = HoldMax2(i)
                        HoldMax2(i) = Max
                        Max = MatchValue
                        MatchValue = Hold(i)
                        Hold(i) = place
                        place = MatchValue
                    End If
                Next i
            End If
        Next
        If Hold(Priority) < 0 Then
            Return -99
        Else
            Return Hold(Priority)
        End If
    End Function

    Public Function GetNext(ByVal CurrentPart As Int32, ByVal PrevPart As Int32) As Int32
        'Function to recursively loop through the mosaic to generate the problem answer.

        Dim NextPart, Rank, i As Int32
        ' i is one less than the row holding CurrentPart's value; for a child written to row 3,
        ' WriteIndex is then 4 and i is 2, and that branch's end marker is -2.
        i = WriteIndex - 2

        ' Visits up to three neighbours in descending order, descending fully into each before
        ' taking the next, so branches appear in depth-first order in StructureString.
        For Rank = 0 To 2
            'Find the next piece
            NextPart = FindMax(CurrentPart, PrevPart, Rank)
            If NextPart < 0 Then 'Can not find the neighbor
                'No neighbor of same size so put the EndOfLine marker
                If StructureString(WriteIndex - 1, 0) < 0 Then
                    StructureString(WriteIndex - 1, 0) = 0 - i
                Else
                    StructureString(WriteIndex, 0) = 0 - i
                    WriteIndex = WriteIndex + 1
                End If
                ' The first missing rank ends the loop, since lower ranks cannot exist once a
                ' higher one is absent.
                Exit For
            End If
            'Matching neighbor found, so write it down and call GetNext recursively
            StructureString(WriteIndex, 0) = Math.Abs(MosaicPart(NextPart).Value)
            WriteIndex = WriteIndex + 1
            GetNext(NextPart, CurrentPart)
        Next Rank
        ' CheckIt ignores the return value; the useful output is what was written to
        ' StructureString and WriteIndex.
        Return NextPart
    End Function

    Public Function ReturnMaxPiece(ByVal Part1 As Int32, ByVal PrevPart1 As Int32, ByVal Part2 As Int32, ByVal PrevPart2 As Int32, _
        ByVal Priority As Int32, ByVal ReturnPiece As Boolean) As Int32

        'Function to determine which of two current parts has the largest neighbor. Arguments are Part1 and Part2: parts to be compared.
        'PrevPart1 and PrevPart2: the parts preceeding and lying between Part1 and Part2.
        'Priority indicates which of the largest neighors is to be compared. ReturnPiece is a flag used to decide what is returned by the routine.
        'ReturnPiece true - returns either Part1 or Part2 depending on which part has the larger Priority'th neighbor
        'ReturnPiece false - returns the Priority'th neighbor of the part larger than the other (i.e. the larger neighbor of the other piece)
        Dim MatchValue As Int32, Max, HoldMax As Double, HoldMax2(8) As Double, HoldMax3(8) As Double, HoldMax4(8) As Double, HoldMax5(8) As Double, Polygon, k, i As Int32
        ' Ranks Part1's neighbours into HoldMax2 (values) and HoldMax3 (part indices) with the
        ' same insertion and tie-break as FindMax; empty slots here hold 0 rather than -1.
        For Polygon = 0 To MosaicPart(Part1).NumSides
            If PrevPart1 <> Math.Abs(MosaicPart(Part1).MatchedPart(Polygon)) And MosaicPart(Part1).MatchedPart(Polygon) <> 999 Then
                Max = Math.Abs(MosaicPart(MosaicPart(Part1).MatchedPart(Polygon)).Value)
                k = MosaicPart(Part1).MatchedPart(Polygon)
                For i = 0 To Polygon
                    If Max = HoldMax2(i) And Max > 0 Then
                        MatchValue = ReturnMaxPiece(k, Part1, CInt(HoldMax3(i)), Part1, 0, True)
                        If MatchValue <> -99 Then
                            If MatchValue = HoldMax3(i) Then
                                HoldMax2(i) = HoldMax2(i) + 0.1
                            Else
                                Max = Max + 0.1
                            End If
                        End If
                    End If
                    If Max > HoldMax2(i) Then
                        HoldMax = HoldMax2(i)
                        HoldMax2(i) = Max
                        Max = HoldMax
                        HoldMax = HoldMax3(i)
                        HoldMax3(i) = k
                        k = HoldMax
                    End If
                Next i
            End If
        Next Polygon
        ' Ranks Part2's neighbours into HoldMax4 and HoldMax5 the same way, excluding PrevPart2.
        For Polygon = 0 To MosaicPart(Part2).NumSides
            If PrevPart2 <> Math.Abs(MosaicPart(Part2).MatchedPart(Polygon)) And MosaicPart(Part2).MatchedPart(Polygon) <> 999 Then
                Max = Math.Abs(MosaicPart(MosaicPart(Part2).MatchedPart(Polygon)).Value)
                k = MosaicPart(Part2).MatchedPart(Polygon)
                For i = 0 To Polygon
                    If Max = HoldMax4(i) And Max > 0 Then
                        MatchValue = ReturnMaxPiece(k, Part2, CInt(HoldMax5(i)), Part2, 0, True)
                        If MatchValue <> -99 Then
                            If MatchValue = HoldMax5(i) Then
                                HoldMax4(i) = HoldMax4(i) + 0.1
                            Else
                                Max = Max + 0.1
                            End If
                        End If
                    End If
                    If Max > HoldMax4(i) Then
                        HoldMax = HoldMax4(i)
                        HoldMax4(i) = Max
                        Max = HoldMax
                        HoldMax = HoldMax5(i)
                        HoldMax5(i) = k
                        k = HoldMax
                    End If
                Next i
            End If
        Next Polygon
        For i = Priority To 3
            ' Comparing rounded values ignores the 0.1 tie-break bumps, so 5.1 against 5 counts as
            ' equal and falls through to the deeper comparison below.
            If CInt(HoldMax2(i)) > CInt(HoldMax4(i)) Then
                If ReturnPiece = True Then Return Part1 Else Return CInt(HoldMax3(i))
            ElseIf CInt(HoldMax4(i)) > CInt(HoldMax2(i)) Then
                If ReturnPiece = True Then Return Part2 Else Return CInt(HoldMax5(i))
            End If
            ' Stops when Part2 has no neighbour at this rank; the function then falls through to
            ' returning Part1.
            If HoldMax4(i) = 0 Then Exit For
            ' Equal neighbours at this rank are resolved by comparing the neighbours themselves at
            ' the same rank, one level deeper, and the result is mapped back to Part1 or Part2.
            k = ReturnMaxPiece(CInt(HoldMax3(i)), Part1, CInt(HoldMax5(i)), Part2, i, True)
            If k = HoldMax3(i) Then
                If ReturnPiece = True Then Return Part1 Else Return CInt(HoldMax3(i))
            End If
            If k = HoldMax5(i) Then
                If ReturnPiece = True Then Return Part2 Else Return CInt(HoldMax5(i))
            End If
        Next i
        ' When no rank differs, Part1 wins, so ties favour the first argument.
        Return Part1

    End Function

    ''' <summary>
    ''' Handles both typed numbers and the value NextProblem writes; i keeps the previous problem so
    ''' that it can be restored.
    ''' </summary>
    Private Sub tProbNum_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tProbNum.TextChanged
        Dim i As Int16
        If tProbNum.Text <> "" And ReDrawProblem = True Then
            i = CurrentProblem
            If Not Int16.TryParse(tProbNum.Text, CurrentProblem) Then CurrentProblem = -1

            ' Text that is no number, and numbers below 0 or above the last problem, restore the
            ' previous one; a valid typed number is shown even if solved.
            If CurrentProblem >= 0 And CurrentProblem <= NumberOfProblems Then
                ' Forces the typed problem to show even if fully solved, then clears the flag so
                ' the Next and back buttons skip solved problems again.
                ShowIfSolved = True
                NextProblem(CurrentProblem)
                ShowIfSolved = False
            Else
                Globals.Strng = "That problem does not exist."
                OKMessage.DefInstance.ShowDialog()
                CurrentProblem = i
            End If
        End If
    End Sub

    Private Sub Help2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help2.Click
        ProblemHelp.DefInstance.Show()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Ruler.DefInstance.Show()
    End Sub

    ''' <summary>
    ''' Steps back one problem, stopping at 0; NextProblem still skips forward past fully solved
    ''' problems, so stepping back from 3 onto a solved problem 2 lands on 3 again.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        CurrentProblem -= 1
        If CurrentProblem < 0 Then CurrentProblem = 0
        NextProblem(CurrentProblem)
    End Sub
End Class
