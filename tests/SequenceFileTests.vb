Public Class SequenceFileTests
    Private ReadOnly m_dlgPins As DownloadSeqs.ChangePins

    Sub New()
        ClearSavedState()
        m_dlgPins = DownloadSeqs.My.MyProject.Forms.ChangePins
    End Sub

    <Fact>
    Sub StartShowsPortsAndLastFile()
        SetRegistry("FileName", "/tmp/last.eep")
        Dim f = OpenMain()
        Assert.Equal("Download Sequences", f.Text)
        Assert.Equal("/tmp/last.eep", f.FileName.Text)
        Assert.Equal(IO.Ports.SerialPort.GetPortNames(), f.ComLB.Items.Cast(Of String))
        f.Close()
    End Sub

    <Fact>
    Sub LayoutKeptBetweenRuns()
        Dim f = OpenMain()
        f.Size = New Drawing.Size(800, 500)
        f.Location = New Drawing.Point(30, 40)
        f.SplitContainer1.SplitterDistance = 120
        f.SplitContainer2.SplitterDistance = 70
        f.Close()
        DownloadSeqs.My.MySettings.Default.Save()
        DownloadSeqs.My.MySettings.Default.Reload()
        f = OpenMain()
        Assert.Equal(New Drawing.Size(800, 500), f.Size)
        Assert.Equal(New Drawing.Point(30, 40), f.Location)
        Assert.Equal(120, f.SplitContainer1.SplitterDistance)
        Assert.Equal(70, f.SplitContainer2.SplitterDistance)
        f.Close()
    End Sub

    <Fact>
    Sub BrowsePutsChosenFileInBoxAndRegistry()
        Dim sFile = WriteEEP("browse.eep", SEQ_TWO_SERVOS)
        Dim f = OpenMain()
        f.ComLB.SelectedIndex = -1 'the file is remembered with no port chosen too
        WhenDialogOpens(Sub()
                            'Type the name into the dialog's file name box and press Open.
                            Dim dlg = Application.OpenForms(Application.OpenForms.Count - 1)
                            AllControls(dlg).OfType(Of ComboBox).First(Function(c) c.Text = "OpenFileDialog1").Text = sFile
                            AllControls(dlg).OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                        End Sub)
        f.Browse.PerformClick()
        Assert.Equal("EEProm File (*.eep)|*.EEP|PEP CSV files (*.csv)|*.CSV|All Files (*.*)|*.*", f.OpenFileDialog1.Filter)
        Assert.Equal(sFile, f.FileName.Text)
        Assert.Equal(sFile, GetRegistry("FileName"))
        f.Close()
    End Sub

    <Fact>
    Sub ReadsEEPFile()
        Dim f = OpenMain()
        Assert.Equal({"0 2 2 23", "1 3 1 22"}, ReadFile(f, WriteEEP("two.eep", SEQ_TWO_SERVOS, SEQ_THREE_SERVOS)))
        Assert.Equal("Seq # Servos Steps Size", Columns(f.LVSeqHeaders))
        Assert.True(f.LVSeqHeaders.Items.Cast(Of ListViewItem).All(Function(i) i.Checked))
        Assert.Equal({"Count of Seq: 2", "S: 0 Start: 256 Servos: 2 Steps:2 Total bytes: 23",
                      "S: 1 Start: 279 Servos: 3 Steps:1 Total bytes: 22"}, Log(f))
        Assert.True(f.Download.Enabled)
        f.Close()
    End Sub

    <Fact>
    Sub ReadsCSVFile()
        'The file's decimal point stays a point where the system writes a comma.
        Dim ciSystem = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Dim f = OpenMain()
        Assert.Equal({"0 6 2 51", "1 6 1 37", "2 6 1 37"}, ReadFile(f, WriteCSV()))
        'Pins from the header, pulse widths 1500 + value * 166.6 / 16, the time field last but one.
        Assert.Equal("Seq Time 10 11 12 13 14 15", Columns(f.LVSeqDetails))
        Assert.Equal({"0 500 1500 1667 1333 1500 1500 1500", "1 250 1587 1500 1500 1500 1500 1500"}, Rows(f.LVSeqDetails))
        f.Close()
        Threading.Thread.CurrentThread.CurrentCulture = ciSystem
    End Sub

    <Fact>
    Sub BadFilesAreReported()
        Dim f = OpenMain()
        ReadFile(f, Path.Combine(Path.GetTempPath(), "missing.eep"))
        ReadFile(f, TempFile("bad.eep", "EEPROM", "0000;zz"))
        Assert.Empty(ReadFile(f, TempFile("short.csv", "Step;Seq;Name;Pin10;Pin11;Loop;Time;")))
        Dim asLog = Log(f)
        Assert.Equal(3, asLog.Count)
        Assert.All(asLog, Sub(s) Assert.StartsWith("Error in Loading Sequences:", s))
        Assert.Equal("Error in Loading Sequences:CSV file format error", asLog(2))
        f.Close()
    End Sub

    <Fact>
    Sub ShowsStepsOfSelectedSequence()
        Dim f = OpenMain()
        ReadFile(f, WriteEEP("two.eep", SEQ_TWO_SERVOS, SEQ_THREE_SERVOS))
        Assert.Equal({"0 100 1500 2000", "1 200 1000 1500"}, Rows(f.LVSeqDetails))
        SelectSeq(f, 1)
        Assert.Equal("Seq Time 0 1 2", Columns(f.LVSeqDetails))
        Assert.Equal({"0 500 1500 1500 1500"}, Rows(f.LVSeqDetails))
        f.Close()
    End Sub

    <Fact>
    Sub UpdatePinsRewritesSequencesThatFitAndIsKept()
        Dim f = OpenMain()
        ReadFile(f, WriteEEP("two.eep", SEQ_TWO_SERVOS, SEQ_THREE_SERVOS))
        ChangePins(f, "5,6")
        Assert.Equal({"Updating Pins in sequences", "Updating complete"}, Log(f).Skip(3))
        Assert.Equal("5,6", GetRegistry("ChangePinOrder"))
        'The sequence with two servos takes the pins, the one with three keeps its own.
        SelectSeq(f, 0)
        Assert.Equal("Seq Time 5 6", Columns(f.LVSeqDetails))
        SelectSeq(f, 1)
        Assert.Equal("Seq Time 0 1 2", Columns(f.LVSeqDetails))

        'At the next start the list comes back; Cancel changes nothing.
        DownloadSeqs.My.MyProject.Forms.ChangePins = Nothing
        Dim dlg = DownloadSeqs.My.MyProject.Forms.ChangePins
        Dim asShown As String() = Nothing
        WhenDialogOpens(Sub()
                            asShown = dlg.LBPins.Items.Cast(Of String).ToArray()
                            dlg.PinNum.Text = "9"
                            dlg.BtnAdd.PerformClick()
                            dlg.Cancel_Button.PerformClick()
                        End Sub)
        f.CPBtn.PerformClick()
        Assert.Equal({"5", "6"}, asShown)
        Assert.Equal(5, Log(f).Count)
        Assert.Equal("5,6", GetRegistry("ChangePinOrder"))
        f.Close()
    End Sub

    <Fact>
    Sub NonNumericPinIsShownAndChangesNothing()
        Dim f = OpenMain()
        ReadFile(f, WriteEEP("two.eep", SEQ_TWO_SERVOS, SEQ_THREE_SERVOS))
        Dim sMessage As String = Nothing
        Dim fStillOpen As Boolean
        'Update with a bad entry shows the error and keeps the dialog open; the user then cancels.
        WhenDialogOpens(Sub()
                            m_dlgPins.PinNum.Text = "5,x"
                            m_dlgPins.BtnAdd.PerformClick()
                            WhenDialogOpens(Sub()
                                                'Mono's message box keeps its text in a field.
                                                Dim box = Application.OpenForms(Application.OpenForms.Count - 1)
                                                sMessage = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                                                box.Close()
                                            End Sub)
                            m_dlgPins.OK_Button.PerformClick()
                            fStillOpen = m_dlgPins.Visible
                            m_dlgPins.Cancel_Button.PerformClick()
                        End Sub)
        f.CPBtn.PerformClick()
        Assert.Equal("Error in Pin list:Input string was not in a correct format.", sMessage)
        Assert.True(fStillOpen)
        Assert.Null(GetRegistry("ChangePinOrder"))
        Assert.Equal(3, Log(f).Count)
        SelectSeq(f, 0)
        Assert.Equal("Seq Time 3 7", Columns(f.LVSeqDetails))
        f.Close()
    End Sub

    <Fact>
    Sub PinListEditing()
        Dim dlg As New DownloadSeqs.ChangePins
        dlg.Show()
        dlg.LBPins.Items.Clear()
        'Semicolons win over commas.
        dlg.PinNum.Text = "1;2,3"
        dlg.BtnAdd.PerformClick()
        Assert.Equal({"1", "2,3"}, dlg.LBPins.Items.Cast(Of String))
        'Replace overwrites from the selected item on and appends the rest.
        dlg.LBPins.SelectedIndex = 1
        Assert.Equal("2,3", dlg.PinNum.Text)
        dlg.PinNum.Text = "7,8"
        dlg.BtnRepl.PerformClick()
        Assert.Equal({"1", "7", "8"}, dlg.LBPins.Items.Cast(Of String))
        dlg.LBPins.SelectedIndex = 0
        dlg.BtnRemove.PerformClick()
        Assert.Equal({"7", "8"}, dlg.LBPins.Items.Cast(Of String))
        dlg.Close()
    End Sub

    <Fact>
    Sub TerminalLogMenu()
        Dim f = OpenMain()
        f.LBTerminal.Items.AddRange({"one", "two"})
        Raise(f.LBTerminal, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        Assert.Same(f.PMTerminal, f.LBTerminal.ContextMenuStrip)
        f.LBTerminalSelectAll.PerformClick()
        Assert.Equal(2, f.LBTerminal.SelectedIndices.Count)
        f.LBTerminalCopytoClipBoard.PerformClick()
        Assert.Equal("one" & vbCrLf & "two" & vbCrLf, Clipboard.GetText())
        f.LBTerminalClear.PerformClick()
        Assert.Empty(f.LBTerminal.Items)
        f.Close()
    End Sub

    Private Sub ChangePins(ByVal f As DownloadSeqs.DownloadSeqs, ByVal sPins As String)
        WhenDialogOpens(Sub()
                            m_dlgPins.PinNum.Text = sPins
                            m_dlgPins.BtnAdd.PerformClick()
                            m_dlgPins.OK_Button.PerformClick()
                        End Sub)
        f.CPBtn.PerformClick()
    End Sub

    Private Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(child) {child}.Concat(AllControls(child)))
    End Function
End Class
