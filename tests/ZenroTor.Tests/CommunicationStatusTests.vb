''' <summary>
''' The fingerprint Communication Status screen, opened for a sender with rows in
''' Comm_Send_Packet_Fingerprint_UC on a new upgraded database and left to its own refresh timer
''' (made faster here), buttons and closing.
''' </summary>
Public Class CommunicationStatusTests
    ''' <summary>
    ''' The screen counts and deletes only this sender's rows. Rows queued under another sender
    ''' check that they are left alone.
    ''' </summary>
    Private Const Sender As String = "10.0.0.1"

    ''' <summary>
    ''' Every row goes to the same destination and terminal; only the command, status, result and
    ''' sender vary.
    ''' </summary>
    Private Shared Sub Queue(ByVal command As String, ByVal status As String, Optional ByVal result As String = "", Optional ByVal from As String = Sender)
        TestDatabase.Execute("INSERT INTO Comm_Send_Packet_Fingerprint_UC (SenderIPAddress, DestIPAddress, TerminalID, PacketCommand, PacketStatus, PacketResult) VALUES (?, '10.0.0.9', '1', ?, ?, ?)", from, command, status, result)
    End Sub

    Private Shared Function Rows(ByVal where As String) As Long
        Return CLng(TestDatabase.Value("SELECT COUNT(*) FROM Comm_Send_Packet_Fingerprint_UC WHERE " & where))
    End Function

    Private Shared Function OpenScreen() As CommunicationStatus_Fingerprint_UC
        Dim form As New CommunicationStatus_Fingerprint_UC With {.gSenderIPAddress = Sender, .gCommunicationType = "FINGERPRINT", .gCommunicationTypeName = "Fingerprint"}
        ' The refresh runs off this timer, so a short interval keeps RunUntil's waits short.
        form.TimerRefresh.Interval = 50
        form.Show()
        Return form
    End Function

    ' Lets the screen run (timers, messages) until the condition holds; False after 10 seconds.
    Private Shared Function RunUntil(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As Date = Now.AddSeconds(10)
        Do Until condition()
            If Now > until Then Return False
            ' Pumps the message queue so the form's timer can tick on this thread. The sleep keeps
            ' the loop from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    <Fact>
    Public Sub CountsAndProgressFollowTheSendersRows()
        TestDatabase.Open(upgrade:=True)
        ' This sender gets two SW rows, three SC rows and one SE row. An extra SW row under
        ' another sender must not be counted.
        Queue("REG", "SW") : Queue("UREG", "SW")
        Queue("REG", "SC") : Queue("URGA", "SC") : Queue("REG", "SC")
        Queue("REG", "SE", "ER0001")
        Queue("REG", "SW", from:="10.0.0.2")
        Using form = OpenScreen(), watcher As New ModalWatcher()
            Assert.True(RunUntil(Function() form.teTotalCount.Text <> ""))
            ' Expects a total of 6, with 2 in progress (SW), 3 completed (SC) and 1 failed (SE);
            ' the other sender's row is left out.
            Assert.Equal({"Fingerprint", "6", "2", "3", "1"}, {form.teType.Text, form.teTotalCount.Text, form.teInProgressCount.Text, form.teCompletedCount.Text, form.teFailedCount.Text})
            Assert.Equal(Drawing.Color.Red, form.teFailedCount.ForeColor)
            Assert.Equal(6, form.ProgressBarControl.Properties.Maximum)
            ' Position 4 is completed plus failed (3 + 1), out of a maximum of 6.
            Assert.Equal(4, form.ProgressBarControl.Position)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub FailuresAreRetriedTwiceThenShownAndRetryResendsThem()
        TestDatabase.Open(upgrade:=True)
        Queue("REG", "SC", "OK0000")
        Queue("REG", "SE", "ER0001") : Queue("UREG", "SE", "NR0000")
        Using form = OpenScreen(), watcher As New ModalWatcher()
            ' The screen turns failed rows back to SW on its own. The test fails them again each
            ' time to drive the second automatic retry.
            For retry = 1 To 2
                Assert.True(RunUntil(Function() Rows("PacketStatus = 'SW'") = 2), "automatic retry " & retry)
                TestDatabase.Execute("UPDATE Comm_Send_Packet_Fingerprint_UC SET PacketStatus = 'SE' WHERE PacketStatus = 'SW'")
            Next
            ' After the second retry the rows stay SE, and the screen enables Retry instead of
            ' resending.
            Assert.True(RunUntil(Function() form.btRetry.Enabled))
            Assert.Equal(2L, Rows("PacketStatus = 'SE'"))
            Assert.True(form.grpResultView.Expanded)
            ' Index 3 lists only the two failed rows; index 0 below lists all three, with the
            ' completed row first.
            Assert.Equal(3, form.rgpReportType.SelectedIndex)
            Dim grid = form.gvCommStatus
            Assert.Equal(2, grid.RowCount)
            ' The grid shows display texts rather than codes: REG as Registered, SE as Upload
            ' error and ER0001 as Error 0001. In the second row, UREG shows as Deleted and NR0000
            ' as No response.
            Assert.Equal({"Registered", "Upload error", "Error 0001"}, {grid.GetRowCellValue(0, "PacketCommand"), grid.GetRowCellValue(0, "PacketStatus"), grid.GetRowCellValue(0, "PacketResult")})
            Assert.Equal({"Deleted", "No response"}, {grid.GetRowCellValue(1, "PacketCommand"), grid.GetRowCellValue(1, "PacketResult")})
            form.rgpReportType.SelectedIndex = 0
            Assert.Equal(3, grid.RowCount)
            Assert.Equal("Upload completed", grid.GetRowCellValue(0, "PacketStatus"))

            ' A manual retry sets both failed rows back to SW and collapses the result view.
            form.btRetry.PerformClick()
            Assert.Equal(2L, Rows("PacketStatus = 'SW'"))
            Assert.False(form.grpResultView.Expanded)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub CancelStopsTheServerThenMarksWaitingRowsStopped()
        TestDatabase.Open(upgrade:=True)
        ' The control row must already exist for Cancel to switch its RSTART to CSTOP.
        TestDatabase.Execute("INSERT INTO Comm_Control_Fingerprint_UC (SenderIPAddress, CommCommand) VALUES (?, 'RSTART')", Sender)
        Queue("REG", "SW") : Queue("REG", "SW") : Queue("REG", "SC")
        Using form = OpenScreen(), watcher As New ModalWatcher()
            form.btCancel.PerformClick()
            Assert.Equal("CSTOP", TestDatabase.Value("SELECT CommCommand FROM Comm_Control_Fingerprint_UC"))
            ' After the stop, the screen marks both SW rows SR; the SC row keeps its status.
            Assert.True(RunUntil(Function() Rows("PacketStatus = 'SR'") = 2))
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ClosingDeletesTheSendersRowsAndAllCompletedClosesItself()
        TestDatabase.Open(upgrade:=True)
        Queue("REG", "SW") : Queue("REG", "SE")
        Queue("REG", "SW", from:="10.0.0.2")
        Using form = OpenScreen(), watcher As New ModalWatcher()
            ' With SW rows pending, closing asks for confirmation, and the watcher collects both
            ' message lines.
            form.Close()
            Assert.Equal({"The communication is in progress.", "Do you want to cancel the communication?"}, watcher.Messages)
            Assert.Equal(0L, Rows("SenderIPAddress = '" & Sender & "'"))
            ' Only the other sender's row is left.
            Assert.Equal(1L, Rows("1 = 1"))
        End Using

        Queue("REG", "SC") : Queue("UREG", "SC")
        ' No watcher is used here because with only SC rows no prompt is expected. The screen must
        ' close itself once its timer finds every row completed, deleting them.
        Using form = OpenScreen()
            Assert.True(RunUntil(Function() form.IsDisposed))
            Assert.Equal(0L, Rows("SenderIPAddress = '" & Sender & "'"))
        End Using
    End Sub

End Class
