''' <summary>
''' The rules, branches and error paths that the jobs rest on.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Each row gives the EPCs on the reader as one comma-separated string that becomes the field
    ''' file's lines: an AWC tag with no record, a tag that is not an AWC tag, and five tags at
    ''' once.
    ''' </summary>
    <Theory>
    <InlineData(Station.Unknown96, "Not in CWS: C3000000007", "TagInitialization")>
    <InlineData(Station.NotAwc, "The tag is not an AWC tag: initialize it first.", "RecodeScanTags")>
    <InlineData(Station.Tag96 & "," & Station.Tag128 & "," & Station.Unknown96 & "," & Station.NotAwc & ",A60104D10000000124ACBC05",
                "Too many tags on the reader: leave one.", "RecodeScanTags")>
    Public Sub RecodeScanReportsUnknownNonAwcAndTooManyTags(epcs As String, status As String, mode As String)
        ' The unknown tag still moves the station to TagInitialization, while the other two cases
        ' keep it in RecodeScanTags.
        Using s As New Station(epcs.Split(","c))
            s.Scan()
            Assert.Equal(status, s.Form.lblStatus.Text)
            Assert.Equal(mode, s.Mode)
        End Using
    End Sub

    <Theory>
    <InlineData("")>
    <InlineData("999")>
    <InlineData("615399999")>
    Public Sub NewItemNumberIsRejectedWhenEmptyWithoutThePrefixOrUnknown(itemNumber As String)
        Using s As New Station({})
            ' A valid number is typed first, so the rejected value must clear the description and
            ' disable Write instead of passing by leaving the initial empty state in place.
            s.Form.txtRecodeNewManufacturingNumber.Text = "615300202"
            s.Form.txtRecodeNewManufacturingNumber.Text = itemNumber
            Assert.Equal("", s.Form.lblRecodeNewItemNumDescription.Text)
            Assert.False(s.Form.btnRecodeWrite.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub WriteOfATagThatLeftTheReaderMarksTheRowFailed()
        Using s As New Station({Station.Tag96})
            s.EnterNewNumber("615300202")
            ' Replacing the field file with Tag128 after the scan takes the scanned tag off the
            ' reader.
            File.WriteAllText(s.Field, Station.Tag128)
            s.Form.btnRecodeWrite.PerformClick()
            Dim top = s.Form.lsvRecodeRecords.Items(0)
            Assert.Equal(1, top.ImageIndex)
            Assert.Equal("Tag A1123456789 is not in the reader's field.", top.SubItems(2).Text)
            ' The field file still holds Tag128 unchanged, so nothing was written to the tag that
            ' is present.
            Assert.Equal({Station.Tag128}, File.ReadAllLines(s.Field))
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordKeepsThePreviousMode()
        Using s As New Station({})
            ' The wrong password brings an Access Denied box, answered No; the kill page must not
            ' be selected and the highlight stays on the recode button.
            s.Answer(Station.Password("wrong"))
            s.Answer(Station.Click("No"))
            s.ClickWhenIdle(s.Form.btnMenuKillTag)
            Assert.Equal({"Password", "Access Denied"}, s.Captions)
            Assert.Same(s.Form.tbpRecodeTags, s.Form.tbcModes.SelectedTab)
            Assert.Equal(Color.LightSkyBlue, s.Form.btnMenuRecodeTag.BackColor)
            Assert.Equal(SystemColors.Control, s.Form.btnMenuKillTag.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsCancelChangesNothing()
        Using s As New Station({})
            s.Answer(Station.Password("admin"))
            ' 1234 is typed and then Cancel is clicked, so the saved power must stay at the 3000
            ' that Station wrote.
            s.Answer(Sub(f)
                         f.Controls.Find("txtReadPower", True)(0).Text = "1234"
                         Station.Click("Cancel")(f)
                     End Sub)
            s.Form.mnuOptions.PerformClick()
            Assert.Equal(2, s.Captions.Count)
            Assert.Equal(3000, New Configuration().ReadPower)
        End Using
    End Sub

    <Fact>
    Public Sub OptionsSaveNothingWhileAValueCantBeReadAndKeepTheDialogOpen()
        Using s As New Station({})
            ' kept records the state right after the first OK with an unreadable power: how often
            ' the dialog began to close, the text in the box and the saved power.
            Dim kept As Object() = Nothing
            s.Answer(Station.Password("admin"))
            ' --- Run from the message loop, so that the message box the first OK shows gets answered
            s.Answer(Sub(f) f.BeginInvoke(New Action(Sub()
                                                         Dim closings = 0
                                                         AddHandler f.FormClosing, Sub() closings += 1
                                                         Dim power = f.Controls.Find("txtReadPower", True)(0)
                                                         power.Text = "high"
                                                         Station.Click("OK")(f)
                                                         ' Expected to be 0, high and 3000: the first OK
                                                         ' neither closed the dialog, nor changed the text,
                                                         ' nor saved anything.
                                                         kept = {closings, power.Text, New Configuration().ReadPower}
                                                         power.Text = "2000"
                                                         Station.Click("OK")(f)
                                                     End Sub)))
            ' This OK answers the message box that the first OK raises.
            s.Answer(Station.Click("OK"))
            s.Form.mnuOptions.PerformClick()
            Assert.Equal("Options", s.Captions(2))
            Assert.Equal({0, "high", 3000}, kept)
            Assert.Equal(2000, New Configuration().ReadPower)
            Assert.False(s.Form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub IdleStationClosesWithoutAsking()
        Using s As New Station({})
            ' Exit asks for confirmation during a run, so the test first waits for Idle; with no
            ' dialog shown, Captions stays empty.
            Assert.True(s.WaitFor(Function() s.Mode = "Idle"))
            s.Form.mnuExit.PerformClick()
            Assert.True(s.Form.IsDisposed)
            Assert.Empty(s.Captions)
        End Using
    End Sub

End Class
