'Run against the board stand-in that stubs/board.sh starts on $BOARD_PORT.
Public Class BoardTests
    Private ReadOnly m_sPort As String = Environment.GetEnvironmentVariable("BOARD_PORT")

    Sub New()
        ClearSavedState()
    End Sub

    <Fact>
    Sub ChosenPortIsSelectedAtNextStart()
        SetRegistry("FileName", "/tmp/last.eep")
        Dim f = OpenOnBoard()
        Assert.Equal(m_sPort, GetRegistry("CommPort"))
        f.Close()
        f = OpenMain()
        Assert.Equal(m_sPort, f.ComLB.SelectedItem)
        f.Close()
    End Sub

    <Fact>
    Sub PortAtStartWhenNoneOrAMissingOneWasSaved()
        Dim f = OpenMain()
        Assert.Equal(f.ComLB.Items.Count - 1, f.ComLB.SelectedIndex)
        f.Close()
        SetRegistry("FileName", "/tmp/last.eep")
        SetRegistry("CommPort", "/dev/ttyGONE")
        f = OpenMain()
        Assert.Equal(-1, f.ComLB.SelectedIndex)
        f.Close()
    End Sub

    <Fact>
    Sub DownloadsCheckedSequences()
        Dim f = OpenOnBoard()
        ReadFile(f, WriteCSV())
        f.LVSeqHeaders.Items(1).Checked = False
        f.Download.PerformClick()
        Assert.Equal({"Start Download", "Top Level Info downloaded", "Seq 0 Start", "Seq 0 32 byte buffs",
                      "Seq 0 Last buff 19 Bytes", "Seq 0 downloaded - Wait Final Ack", "Seq 0 downloaded - Completed",
                      "Seq 2 Start", "Seq 2 32 byte buffs", "Seq 2 Last buff 5 Bytes",
                      "Seq 2 downloaded - Wait Final Ack", "Seq 2 downloaded - Completed"}, Log(f).Skip(4))
        'The board holds just those two, numbered 0 and 1.
        Assert.Equal({"0 6 2 51", "1 6 1 37"}, ReadFile(f, Environment.GetEnvironmentVariable("BOARD_EEP")))
        SelectSeq(f, 1)
        Assert.Equal({"0 100 1833 1500 1500 1500 1500 1500"}, Rows(f.LVSeqDetails))
        f.Close()
    End Sub

    <Fact>
    Sub DownloadWithNoneCheckedSendsNothing()
        Dim f = OpenOnBoard()
        ReadFile(f, WriteCSV())
        For Each lvItem As ListViewItem In f.LVSeqHeaders.Items
            lvItem.Checked = False
        Next
        f.Download.PerformClick()
        Assert.Equal("No items are Checked", Log(f).Last())
        Assert.DoesNotContain("Start Download", Log(f))
        f.Close()
    End Sub

    <Fact>
    Sub WrongAcknowledgementStopsDownload()
        Dim f = OpenOnBoard()
        ReadFile(f, WriteCSV())
        'Noise on the line: a stray byte before the command makes the board take it for a terminal line.
        Using port As New IO.Ports.SerialPort(m_sPort, 38400)
            port.Open()
            port.Write("x")
        End Using
        f.Download.PerformClick()
        Assert.Equal({"Start Download", "Error in Download:Main Header Ack Error."}, Log(f).Skip(4))
        f.Close()
    End Sub

    <Fact>
    Sub DownloadStopsWhenNoBoardAnswers()
        'A port with nothing on its far end, as when the board is off.
        Using socat = Process.Start("socat", "pty,raw,echo=0,link=/dev/ttyUSB8 pty,raw,echo=0")
            WaitUntil(Function() File.Exists("/dev/ttyUSB8"))
            Dim f = OpenMain()
            f.ComLB.SelectedItem = "/dev/ttyUSB8"
            ReadFile(f, WriteCSV())
            'Should the read wait for ever, taking the port away ends it.
            Threading.Tasks.Task.Delay(15000).ContinueWith(Sub(t) socat.Kill())
            f.Download.PerformClick()
            If Not socat.HasExited Then socat.Kill()
            File.Delete("/dev/ttyUSB8")
            Assert.Equal({"Start Download", "Error in Download:The operation has timed out."}, Log(f).Skip(4))
            f.Close()
        End Using
    End Sub

    <Fact>
    Sub TerminalSendsLinesAndShowsAnswers()
        Dim f = OpenMain()
        'With no port chosen Connect does nothing.
        f.ComLB.SelectedIndex = -1
        f.BTTerminal.PerformClick()
        Assert.Equal("Connect", f.BTTerminal.Text)
        f.ComLB.SelectedItem = m_sPort
        f.BTTerminal.PerformClick()
        WaitUntil(Function() Log(f).Contains("*** Thread Start ***"))
        Assert.Equal("Disconnect", f.BTTerminal.Text)
        Assert.False(f.Download.Enabled)
        f.TBTerminal.Text = "hello board"
        Raise(f.TBTerminal, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("", f.TBTerminal.Text)
        WaitUntil(Function() Log(f).Contains("hello board"))
        Assert.Contains(">> hello board", Log(f))
        f.BTTerminal.PerformClick()
        WaitUntil(Function() Log(f).Contains("*** Thread Canceled ***"))
        Assert.Equal("Connect", f.BTTerminal.Text)
        Assert.True(f.Download.Enabled)
        f.Close()
    End Sub

    Private Function OpenOnBoard() As DownloadSeqs.DownloadSeqs
        OpenOnBoard = OpenMain()
        OpenOnBoard.ComLB.SelectedItem = m_sPort
    End Function
End Class
