Imports System.IO

''' <summary>The start behind the licence check, unlicensed, and the canvas settings it keeps.</summary>
Public Class LicenceTests
    Const Purchase = "You do not have an active license; you will be limited to 3 parts.  Would you like to purchase a license online now?"
    Const SiteExpired = "Site license has expired.  Limited to three pieces."

    <Fact>
    Public Sub FreshInstallationGetsANumberAndAnUnpaidLicenceFile()
        Fresh()
        StartForm1("No")
        ' Fresh leaves Val3 at 9999, so a value inside 1 to 2999 shows that the first start
        ' replaced it; the test only bounds the number.
        Dim Number = CInt(InstallKey().GetValue("Val3"))
        Assert.InRange(Number, 1, 2999)
        ' The licence file is written into the new working folder that Fresh moved to, so no
        ' earlier run leaves one behind; only its size is checked.
        Assert.Equal(432L, New FileInfo("NMRMosaic.lic").Length)
        Assert.Equal({Purchase}, Seen)
        ' PartLimit is the highest slot allowed, counted from 0, so 2 means three parts: slots 0,
        ' 1 and 2.
        Assert.Equal(2, PartLimit)
        Assert.True(Form1.DefInstance.Visible)
    End Sub

    <Fact>
    Public Sub LaterStartRefusesTheFirstStartsLicenceFile()
        Fresh()
        StartForm1("No")
        CloseForms()
        ' Raising PartLimit by hand between starts shows that the second start sets it again from
        ' its own check, instead of keeping what the first start left.
        PartLimit = 20
        StartForm1("No")
        Assert.Equal({Purchase, Purchase}, Seen)
        Assert.Equal(2, PartLimit)
    End Sub

    <Fact>
    Public Sub LapsedSiteLicenceLimitsToThreePieces()
        Fresh()
        ' Val1 is written to the registry before the start, so the start's check reads it; the
        ' test ties this value only to the expired message.
        InstallKey().SetValue("Val1", 823 * 3 + 2)
        StartForm1()
        Assert.Equal({SiteExpired}, Seen)
        Assert.Equal(2, PartLimit)

        ' A timed site licence whose end (Val2 units of 100,000 seconds after February 2005) has
        ' passed says the same and moves Val1 on to the lapsed value.
        Fresh()
        InstallKey().SetValue("Val1", 823 * 3 + 1)
        InstallKey().SetValue("Val2", 1)
        StartForm1()
        Assert.Equal({SiteExpired}, Seen)
        Assert.Equal(2, PartLimit)
        Assert.Equal(823 * 3 + 2, CInt(InstallKey().GetValue("Val1")))
    End Sub

    <Fact>
    Public Sub PlaySoundChoiceIsKeptForTheNextStart()
        Fresh()
        StartForm1("No")
        ' Form1 belongs to the forms' thread, so its checkbox is changed inside Run rather than
        ' from the test thread.
        Run(Sub() Form1.DefInstance.PlaySound.Checked = True)
        CloseForms()
        ' The registry is read only after CloseForms has disposed the canvas, and it holds the
        ' choice as the string "True".
        Assert.Equal("True", InstallKey().GetValue("Sound"))
        StartForm1("No")
        Run(Sub()
                Assert.True(Form1.DefInstance.PlaySound.Checked)
                Form1.DefInstance.PlaySound.Checked = False
            End Sub)
        CloseForms()
        StartForm1("No")
        Run(Sub() Assert.False(Form1.DefInstance.PlaySound.Checked))
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheCanvasAndChecksTheLicenceAgain()
        Fresh()
        StartForm1("No")
        Run(Sub()
                AddMethyl.DefInstance.Show()
                AddMethyl.DefInstance.AddPart.PerformClick()
                ' NumParts holds the last filled slot, so 0 here means the one Methyl went into
                ' slot 0.
                Assert.Equal(0, NumParts)
                Form1.DefInstance.PlaySound.Checked = True
                ' The "No" is queued before Button3 is clicked, because the click raises the
                ' purchase question modally, and the ticker can only answer once it is already
                ' running.
                Answer("No")
                Form1.DefInstance.Button3.PerformClick()
            End Sub)
        ' -1 is the empty canvas: no slot is filled, and the next part goes into slot 0.
        Assert.Equal(-1, NumParts)
        Assert.Equal({Purchase, Purchase}, Seen)
        Assert.Equal(2, PartLimit)
    End Sub
End Class
