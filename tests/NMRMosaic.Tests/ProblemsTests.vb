Imports System.IO

''' <summary>The practice window: Problems.dat, the name dialog, Check Structure and saved progress.</summary>
Public Class ProblemsTests
    ''' <summary>
    ''' The OKMessage text shown when a check passes; the tests compare it with the last item in
    ''' Seen.
    ''' </summary>
    Const Solved = "Congratulations! You have solved this spectrum!"

    ''' <summary>Starts the canvas unlicensed and opens Practice Problems under the given name.</summary>
    Private Shared Sub OpenProblems(ByVal Name As String)
        Fresh()
        StartForm1("No")
        Run(Sub()
                ' The name is queued before the click because Practice Problems opens the YourName
                ' dialog modally, and the ticker fills in the name.
                Answer(Name)
                Form1.DefInstance.PracticeProblems.PerformClick()
            End Sub)
    End Sub

    Private Shared Sub CheckStructure()
        Run(Sub()
                Answer()
                ' Answer() runs first so that the ticker closes the result message that Check
                ' Structure shows, whichever text it has.
                Problems.DefInstance.CheckIt.PerformClick()
            End Sub)
    End Sub

    ''' <summary>What the progress file of Name holds, read as ReadProblems reads it.</summary>
    Private Shared Function Progress(ByVal Name As String) As Boolean(,)
        ' With bounds 100 and 5 the array is 101 by 6, and FileGet fills all of it in one read;
        ' the test reads (0, 0) as problem 0, compound A.
        Dim SolvedProblems(100, 5) As Boolean
        FileOpen(1, Path.Combine("c:", Name & ".NMRMosaic"), OpenMode.Binary, OpenAccess.Read)
        FileGet(1, SolvedProblems)
        FileClose(1)
        Return SolvedProblems
    End Function

    <Fact>
    Public Sub OpensOnTheFirstProblemAfterTheNameDialog()
        OpenProblems("ann")
        Run(Sub()
                Dim Window = Problems.DefInstance
                ' The first dialog is the purchase prompt from the unlicensed start, so only its
                ' beginning is matched; the second is the name dialog.
                Assert.Equal({"Purchase?", "YourName"}, {If(Seen(0).StartsWith("You do not"), "Purchase?", Seen(0)), Seen(1)})
                Assert.True(Window.Visible)
                Assert.Equal({"0", "C2H6O", "Compound A"}, {Window.tProbNum.Text, Window.MolForm.Text, Window.SpecName.Text})
                ' Problem 0 shows buttons only for its two compounds, A and B.
                Assert.Equal({True, True, False, False, False}, {Window.A.Visible, Window.B.Visible, Window.C.Visible, Window.D.Visible, Window.E.Visible})
                Assert.Equal({True, True, True, True}, {Window.HNMR.Visible, Window.CNMR.Visible, Window.IR.Visible, Window.MassSpec.Visible})
                Window.B.PerformClick()
                Assert.Equal({"C3H6O", "Compound B"}, {Window.MolForm.Text, Window.SpecName.Text})
                ' Switching to compound B changes which spectra buttons are shown: B has no IR or
                ' mass spectrum.
                Assert.Equal({True, True, False, False}, {Window.HNMR.Visible, Window.CNMR.Visible, Window.IR.Visible, Window.MassSpec.Visible})
            End Sub)
    End Sub

    <Fact>
    Public Sub RightStructureIsSolvedAndKeptForTheNextVisit()
        OpenProblems("bea")
        Ethanol()
        CheckStructure()
        Assert.Equal(Solved, Seen.Last())
        ' Honeydew marks a solved compound; the unsolved compound B shows Yellow below.
        Run(Sub() Assert.Equal(Color.Honeydew, Problems.DefInstance.A.BackColor))
        Assert.True(Progress("bea")(0, 0))
        ' Only compound A was solved, so B's entry in the progress file is still False.
        Assert.False(Progress("bea")(0, 1))

        Run(Sub()
                ' Disposing the window and showing it again makes it ask for the name once more;
                ' answering "bea" reloads the saved progress, and A comes back Honeydew.
                Problems.DefInstance.Dispose()
                Answer("bea")
                Problems.DefInstance.Show()
                Assert.Equal({Color.Honeydew, Color.Yellow}, {Problems.DefInstance.A.BackColor, Problems.DefInstance.B.BackColor})
            End Sub)
    End Sub

    <Fact>
    Public Sub WrongStructureIsRefusedAndNothingIsSaved()
        OpenProblems("cid")
        Acetone()
        CheckStructure()
        Assert.StartsWith("Sorry, this structure is not correct.", Seen.Last())
        Run(Sub() Assert.Equal(Color.Yellow, Problems.DefInstance.A.BackColor))
        ' The progress file for "cid" exists but is empty: opening under a name creates it, and
        ' the failed check writes nothing into it.
        Assert.Equal(0L, New FileInfo(Path.Combine("c:", "cid.NMRMosaic")).Length)

        ' Going on without saving solves the compound but writes no progress file at all.
        OpenProblems("nosave")
        Ethanol()
        CheckStructure()
        Assert.Equal(Solved, Seen.Last())
        ' Answering "nosave" leaves the "c:" folder with no files, even after a solve.
        Assert.Empty(Directory.GetFiles("c:"))
    End Sub

    <Fact>
    Public Sub NextPreviousAndTypedNumbersMoveBetweenProblems()
        OpenProblems("nosave")
        Run(Sub()
                Dim Window = Problems.DefInstance
                Window.NextProb.PerformClick()
                Assert.Equal({"1", "C3H6"}, {Window.tProbNum.Text, Window.MolForm.Text})
                ' A second Next from problem 1 returns to problem 0, so the problems run in a
                ' loop.
                Window.NextProb.PerformClick()
                Assert.Equal({"0", "C2H6O"}, {Window.tProbNum.Text, Window.MolForm.Text})
                ' Button2 from problem 0 leaves the number at 0.
                Window.Button2.PerformClick()
                Assert.Equal("0", Window.tProbNum.Text)
                ' Changing the text loads that problem at once, with no button click.
                Window.tProbNum.Text = "1"
                Assert.Equal("C3H6", Window.MolForm.Text)
                Answer()
                Window.tProbNum.Text = "2"
                Window.tProbNum.Text = "x"
                Window.tProbNum.Text = "-1"
            End Sub)
        ' Each of "2", "x" and "-1" shows the same refusal, one after another, so the last three
        ' texts in Seen are all that message.
        Assert.Equal(Enumerable.Repeat("That problem does not exist.", 3), Seen.Skip(Seen.Count - 3))
        Run(Sub()
                ' After the refusals the window still holds problem 1, the last valid number
                ' typed.
                Assert.Equal("C3H6", Problems.DefInstance.MolForm.Text)
                Problems.DefInstance.NextProb.PerformClick()
                Assert.Equal("C2H6O", Problems.DefInstance.MolForm.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub EveryAnswerIsWhatCheckStructureBuildsForItsCompound()
        OpenProblems("nosave")
        For Each Item In Compounds.Answers
            Run(Sub()
                    ' Each compound starts on an empty canvas, and the problem number and compound
                    ' are chosen before its structure is built.
                    NumParts = -1
                    Problems.DefInstance.tProbNum.Text = CStr(Item.Item1)
                    ' Item2 picks the compound: 0 clicks A, any other value clicks B.
                    If Item.Item2 = 0 Then Problems.DefInstance.A.PerformClick() Else Problems.DefInstance.B.PerformClick()
                End Sub)
            Item.Item3.Invoke()
            CheckStructure()
            Assert.Equal(Solved, Seen.Last())
        Next
        ' Each pass adds one Solved message, so four in Seen means four answers were checked and
        ' all of them passed.
        Assert.Equal(4, Seen.Where(Function(Text) Text = Solved).Count())
    End Sub
End Class
