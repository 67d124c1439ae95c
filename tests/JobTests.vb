''' <summary>
''' One test a job of the station, through the window as the program runs it.
''' </summary>
Public Class JobTests

    <Fact>
    Public Sub StartShowsTheStatusStripAndSelectsRecode()
        ' The Station constructor only returns once core status is Green and reader status
        ' LightGreen, so these strip values are read after both connections are up; the reader
        ' port setting is the field file path, which is why the connection text ends in s.Field.
        Using s As New Station({Station.Tag96})
            Assert.Equal("Version " & GetType(frmMain).Assembly.GetName().Version.ToString(), s.Form.tsslVersion.Text)
            Assert.StartsWith("Shift ", s.Form.tsslCurrentShift.Text)
            Assert.Equal("Connection: " & s.Field, s.Form.tsslRG900Status.Text)
            Assert.Equal("7600", s.Form.tsslCoreStatus.Text)
            ' With no mode button pressed yet, the recode page is the selected tab and its menu
            ' button carries the highlight colour.
            Assert.Same(s.Form.tbpRecodeTags, s.Form.tbcModes.SelectedTab)
            Assert.Equal(Color.LightSkyBlue, s.Form.btnMenuRecodeTag.BackColor)
        End Using
    End Sub

    <Fact>
    Public Sub ModeButtonsSwitchPagesAndKillAsksThePasswordFirst()
        ' An empty field file puts no tag on the reader, and ClickWhenIdle waits for the Idle
        ' title before each click because the mode buttons act in that mode.
        Using s As New Station({})
            s.ClickWhenIdle(s.Form.btnMenuInitTag)
            Assert.Same(s.Form.tbpTagInitializing, s.Form.tbcModes.SelectedTab)
            s.ClickWhenIdle(s.Form.btnMenuReadTag)
            Assert.Same(s.Form.tbpReadTags, s.Form.tbcModes.SelectedTab)
            ' Answers are queued before the click that opens the dialogs, and the 50 ms timer uses
            ' them in order: a password, then OK for the warning that follows, as the two captions
            ' recorded afterwards show.
            s.Answer(Station.Password("admin"))
            s.Answer(Station.Click("OK"))
            s.ClickWhenIdle(s.Form.btnMenuKillTag)
            Assert.Same(s.Form.tbpKillTags, s.Form.tbcModes.SelectedTab)
            Assert.Equal({"Password", "Warning"}, s.Captions)
            ' A password is queued again so that a password dialog opened by Rewrite is answered
            ' rather than closed by the timer, which closes any dialog it has no queued answer
            ' for.
            s.Answer(Station.Password("admin"))
            s.ClickWhenIdle(s.Form.btnMenuRewrite)
            Assert.Same(s.Form.tbpRewrite, s.Form.tbcModes.SelectedTab)
        End Using
    End Sub

    <Fact>
    Public Sub InventoryListsTheTagsOnTheReaderAndClearEmptiesIt()
        ' Two AWC tags that have records in records.txt and one tag that is not an AWC tag are on
        ' the reader together.
        Using s As New Station({Station.Tag96, Station.Tag128, Station.NotAwc})
            s.ClickWhenIdle(s.Form.btnMenuReadTag)
            Dim rows = s.Form.lvwInventory.Items
            ' Waits until all three rows exist and each has a value above 1 in its third column,
            ' so the rows are checked after repeated reads and not after the first one.
            Assert.True(s.WaitFor(Function() rows.Count = 3 AndAlso rows.Cast(Of ListViewItem)().All(Function(r) CInt(r.SubItems(2).Text) > 1)))
            ' Rows are keyed by tag ID for AWC tags and by the raw EPC for the other tag; the
            ' description joins item number and name from records.txt and stays empty where no
            ' record applies.
            Assert.Equal("615300101 Belt 1", rows("A1123456789").SubItems(1).Text)
            Assert.Equal("615300202 Belt 2", rows("B2000000042").SubItems(1).Text)
            Assert.Equal("", rows(Station.NotAwc).SubItems(1).Text)
            Assert.Equal("3", s.Form.lblReadTagCount.Text)
            ' Clear is clicked directly, and both the row collection and the count label must be
            ' zero right afterwards, without waiting.
            s.Form.btnClearInventory.PerformClick()
            Assert.Equal(0, rows.Count)
            Assert.Equal("0", s.Form.lblReadTagCount.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RecodeScanDownloadsTheTagAndSendsFeedback()
        Using s As New Station({Station.Tag96})
            ' Scan activates the window once the mode is ReadTags and waits for a status text; the
            ' single tag is then matched against the records file that Station wrote.
            s.Scan()
            Assert.Equal("DOWNLOADED: 615300101 - Belt 1", s.Form.lblStatus.Text)
            Assert.Equal("A1123456789  item 615300101  process 1  EC 01", s.Form.lblRecodeScanTagTagID.Text)
            Assert.Equal(Station.Tag96, s.Form.lsvRecodeRecords.Items(0).Text)
            Assert.Equal("TagInitialization", s.Mode)
            ' Feedback reaches the service asynchronously, so observations.txt is polled until the
            ' line with the tag ID and station name appears.
            Assert.True(s.WaitFor(Function() s.Observations.Contains(",Feedback,A1123456789,Recode Station 1,1,1")))
        End Using
    End Sub

    <Fact>
    Public Sub NewItemNumberIsLookedUpOnTheService()
        Using s As New Station({})
            ' 615300202 is the item of the second record in records.txt, so the lookup succeeds
            ' and enables Write even though no tag was scanned.
            s.Form.txtRecodeNewManufacturingNumber.Text = "615300202"
            Assert.Equal("6196", s.Form.lblRecodeNewItemNumDescription.Text)
            Assert.True(s.Form.btnRecodeWrite.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RecodeItemDoorCorrectAndCancelMarkTheTopRow()
        Using s As New Station({Station.Tag96})
            ' --- With no tag scanned yet, there is no row to mark
            s.Form.btnRecodeScanTagDoorCorrect.PerformClick()
            s.Form.btnRecodeScanTagRecodeItem.PerformClick()
            Assert.Equal("Idle", s.Mode)
            s.Scan()
            s.Form.btnRecodeScanTagDoorCorrect.PerformClick()
            Dim top = s.Form.lsvRecodeRecords.Items(0)
            ' Each scan adds a row at the top, so Items(0) is the row of the latest scan; door
            ' correct and recode item differ both in image index and in the number in the third
            ' column.
            Assert.Equal({2, 5931}, {top.ImageIndex, CInt(top.SubItems(2).Text)})
            Assert.Equal("Idle", s.Mode)
            s.Scan()
            s.Form.btnRecodeScanTagRecodeItem.PerformClick()
            top = s.Form.lsvRecodeRecords.Items(0)
            Assert.Equal({0, 2475}, {top.ImageIndex, CInt(top.SubItems(2).Text)})
            Assert.Equal("PendingRecode", s.Mode)
            ' Cancel is pressed from the second step, so it must reset both the mode and the step
            ' tabs.
            s.Form.tbcRecodeSteps.SelectedIndex = 1
            s.Form.btnRecodeCancel.PerformClick()
            Assert.Equal("Idle", s.Mode)
            Assert.Equal(0, s.Form.tbcRecodeSteps.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub WriteTagRecodesTheScannedTag()
        Using s As New Station({Station.Tag96})
            ' EnterNewNumber scans, takes Recode item, moves to the second step and types the
            ' number, which the lookup test shows enables Write.
            s.EnterNewNumber("615300202")
            s.Form.btnRecodeWrite.PerformClick()
            Dim top = s.Form.lsvRecodeRecords.Items(0)
            ' The tag ID fills the first two columns and is the same before and after the recode;
            ' only the item changes.
            Assert.Equal({"A1123456789", "A1123456789", "6219"}, top.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text))
            Assert.Equal(0, top.ImageIndex)
            Assert.Equal("Idle", s.Mode)
            ' The field file stands for the tag memory, so after the write its only line must be
            ' the EPC of Tag96 recoded to item 615300202.
            Assert.Equal({Station.Tag96Recoded}, File.ReadAllLines(s.Field))
            Assert.True(s.WaitFor(Function() s.Observations.Contains(",Recoded,A1123456789,")))
        End Using
    End Sub

    <Fact>
    Public Sub ServiceStatusFollowsTheServiceAndObservationsReachIt()
        Using s As New Station({Station.Tag96})
            ' Renaming the folder makes the service unreachable without deleting records.txt, and
            ' moving it back restores it unchanged.
            Directory.Move(s.Service, s.Service & ".away")
            Assert.True(s.WaitFor(Function() s.Form.tsslCoreStatus.BackColor = Color.Yellow))
            ' This scan happens while the service is away; once the folder returns, its feedback
            ' line must still reach observations.txt after the status turns Green.
            s.Scan()
            Directory.Move(s.Service & ".away", s.Service)
            Assert.True(s.WaitFor(Function() s.Form.tsslCoreStatus.BackColor = Color.Green AndAlso s.Form.tsslCoreStatus.Text = "76007651"))
            Assert.True(s.WaitFor(Function() s.Form.tsslCoreStatus.Text = "7600" AndAlso s.Observations.Contains(",Feedback,A1123456789,Recode Station 1,")))
        End Using
    End Sub

    <Fact>
    Public Sub OptionsSaveAndApplyTheReaderPortAndReadPower()
        Using s As New Station({Station.Tag96})
            ' The second field file sits inside the test folder, so Dispose deletes it with the
            ' rest.
            Dim other = Path.Combine(s.Folder, "other.txt")
            File.WriteAllText(other, Station.Tag128)
            s.Answer(Station.Password("admin"))
            ' The Options dialog is answered by finding the two text boxes by name anywhere in its
            ' control tree, filling them and clicking OK; the password answer queued before it is
            ' used first.
            s.Answer(Sub(f)
                         f.Controls.Find("txtReadPower", True)(0).Text = "2000"
                         f.Controls.Find("txtReaderPort", True)(0).Text = other
                         Station.Click("OK")(f)
                     End Sub)
            s.Form.btnMenu.PerformClick()
            s.Form.mnuOptions.PerformClick()
            Dim saved As New Configuration()
            ' CObj makes Object the element type of both array literals, so the Integer power and
            ' the String port are compared in one call.
            Assert.Equal({2000, other}, {CObj(saved.ReadPower), saved.ReaderPort})
            ' The reader control is a private field, so reflection reads _readerControl to check
            ' that the new power reached the live reader and not only the settings.
            Dim reader = DirectCast(GetType(frmMain).GetField("_readerControl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s.Form), NorthernApex.RFID.ThingMagic.M5eControl)
            Assert.Equal(2000, reader.ReadPower)
            Assert.True(s.WaitFor(Function() s.Form.tsslRG900Status.Text = "Connection: " & other))
        End Using
    End Sub

    <Fact>
    Public Sub CloseDuringARunAsksAndNoKeepsTheWindow()
        ' The extra pair sets FormPosition to 0,0, so the position saved when the window closes
        ' can be told apart from it.
        Using s As New Station({Station.Tag96}, "FormPosition", "0,0")
            ' Exit asks for confirmation during a run, so the test waits for ReadTags mode first.
            Assert.True(s.WaitFor(Function() s.Mode = "ReadTags"))
            s.Answer(Station.Click("No"))
            s.Form.mnuExit.PerformClick()
            Assert.False(s.Form.IsDisposed)
            Assert.True(s.Form.Visible)
            s.Form.Location = New Point(100, 80)
            ' Yes closes and disposes the window, and the location set just before must be the one
            ' written to FormPosition.
            s.Answer(Station.Click("Yes"))
            s.Form.mnuExit.PerformClick()
            Assert.True(s.Form.IsDisposed)
            Assert.Equal(2, s.Captions.Count)
            Assert.Equal(New Point(100, 80), New Configuration().FormPosition)
        End Using
    End Sub

    <Fact>
    Public Sub ShiftChangeUpdatesTheStatusStripAndTheCurrentTag()
        ' Boundaries lie five, seven and nine seconds ahead with milliseconds cut off, because the
        ' configured times hold whole seconds; the ShiftManager timer checks once a second, so
        ' each change shows within about a second of its boundary.
        Dim start = Date.Now.AddSeconds(5)
        start = start.AddMilliseconds(-start.Millisecond)
        Dim at = Function(t As Date) t.TimeOfDay.ToString("hh\:mm\:ss")
        Using s As New Station({Station.NotAwc}, "ShiftStartTime", at(start), "ShiftEndTime", at(start.AddSeconds(2)), "ShiftClosure", at(start.AddSeconds(4)))
            ' With all three boundaries still ahead, ShiftManager.Update finds yesterday's closure
            ' as the only candidate at or before now: at 10:00:00 with start 10:00:05, only
            ' yesterday 10:00:09 qualifies, which is shift 3.
            Assert.Equal("Shift 3 - " & start.AddSeconds(4).AddDays(-1).ToString(), s.Form.tsslCurrentShift.Text)
            ' --- A tag that is no AWC tag keeps the station in RecodeScanTags
            s.Scan()
            s.Form.txtRecodeNewManufacturingNumber.Text = "615300202"
            ' _tagManager is private, so reflection fetches it in order to set the tag that the
            ' next shift change must show.
            Dim tags = DirectCast(GetType(frmMain).GetField("_tagManager", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(s.Form), NorthernApex.CabineTRACK.CWS.Comm.TagManager)
            tags.CurrentTag = NorthernApex.CabineTRACK.AWC.AWCTag.ParseEPC(Station.Tag96)
            Assert.True(s.WaitFor(Function() s.Form.tsslCurrentShift.Text = "Shift 1 - " & start.ToString()))
            Assert.Equal("01", s.Form.lblLastTagIdValue.Text)
            ' Clearing CurrentTag before the second boundary must leave the last tag label empty
            ' at the shift 2 change.
            tags.CurrentTag = Nothing
            Assert.True(s.WaitFor(Function() s.Form.tsslCurrentShift.Text.StartsWith("Shift 2 - ")))
            Assert.Equal("", s.Form.lblLastTagIdValue.Text)
            File.Delete(Path.Combine(s.Service, "records.txt"))
            Assert.True(s.WaitFor(Function() s.Form.tsslCurrentShift.Text.StartsWith("Shift 3 - ")))
            ' The shift change validates the form again, and the number is no longer on the service.
            Assert.False(s.Form.btnRecodeWrite.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ReaderStatusFollowsTheReaderAndATimeoutWhileRecodingIsShown()
        Using s As New Station({Station.Tag96})
            s.EnterNewNumber("615300202")
            ' Deleting the field file cuts the reader off: the status text loses the port and
            ' turns LightCoral.
            File.Delete(s.Field)
            Assert.True(s.WaitFor(Function() s.Form.tsslRG900Status.Text = "Connection: " AndAlso s.Form.tsslRG900Status.BackColor = Color.LightCoral))
            s.Form.btnRecodeWrite.PerformClick()
            Assert.Equal("7577", s.Form.lblMessage.Text)
            ' Writing the field file back must bring the reader status to LightGreen again.
            File.WriteAllText(s.Field, Station.Tag96)
            Assert.True(s.WaitFor(Function() s.Form.tsslRG900Status.BackColor = Color.LightGreen))
        End Using
    End Sub

End Class
