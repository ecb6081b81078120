Imports System.Threading.Thread
Imports Microsoft.Win32
Imports System.IO
Imports System.IO.Ports
Imports System.IO.Path
Imports System.Diagnostics.Stopwatch
Public Class DownloadSeqs
    Private g_NumSeqs As Integer
    Private g_awSeqStart(20) As UInt16
    Private g_awSeqSizes(20) As UInt16
    'Note All sizes are less one So size of 1k = 1023
    Private g_abMem(&H8000) As Byte
    Private g_iSelSeq As Integer
    Public g_sCommPort As String
    Public g_sUserInput As String
    Public g_fSendString As Boolean
    'This is a hack for some debug stuff.
    Public XBSW As Stopwatch


    Private Sub DownloadSeqs_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        My.Settings.MainFormSize = Me.Size
        My.Settings.Splitter1 = Me.SplitContainer1.SplitterDistance
        My.Settings.Splitter2 = Me.SplitContainer2.SplitterDistance
    End Sub

    Private Sub DownloadSeqs_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'The WinPed program uses HKEY_CURRENT_USER\software\winped\
        Dim RegKey As RegistryKey = Registry.CurrentUser
        Dim subKey As RegistryKey = RegKey.CreateSubKey("software\DownloadSeqs")
        Dim tmpKeyValue As Object
        g_iSelSeq = -1

        'First get the last used file (also most of the time will be used seq file)
        tmpKeyValue = subKey.GetValue("FileName")
        If tmpKeyValue <> Nothing Then
            FileName.Text = tmpKeyValue.ToString
            'Under Mono FileName_TextChanged closing its handle to the key also ends this one
            subKey = RegKey.CreateSubKey("software\DownloadSeqs")
        End If

        For Each sPort As String In My.Computer.Ports.SerialPortNames
            ComLB.Items.Add(sPort)
        Next

        'and then the size.  It appears that if we set the location for some reason
        'when we set the size the location seems to affect the size
        Me.Size() = My.Settings.MainFormSize
        If My.Settings.Splitter2 <> 0 Then
            Me.SplitContainer1.SplitterDistance = My.Settings.Splitter1
            Me.SplitContainer2.SplitterDistance = My.Settings.Splitter2
        End If

        If ComLB.Items.Count <> 0 Then
            'get the last used commport.
            tmpKeyValue = subKey.GetValue("CommPort")
            If tmpKeyValue <> Nothing Then
                'ok we found a string key
                ComLB.SelectedIndex = ComLB.FindString(tmpKeyValue.ToString)
            Else
                'For lack of better
                ComLB.SelectedIndex = ComLB.Items.Count - 1
            End If
        End If
        subKey.Close()
        RegKey.Close()

        If ComLB.SelectedIndex <> -1 Then
            Try
                'Quick test if we can open the port...
                Using MyPort As SerialPort = My.Computer.Ports.OpenSerialPort(ComLB.Items(ComLB.SelectedIndex), 38400, Parity.None)
                    MyPort.Handshake = Handshake.None
                    MyPort.DtrEnable = False 'Disable this as it forces a reset.
                End Using
            Catch ex As Exception
            End Try
        End If

        XBSW = New Stopwatch()
        g_fSendString = False
    End Sub

    Private Sub ComLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComLB.SelectedIndexChanged
        Dim RegKey As RegistryKey = Registry.CurrentUser
        Dim subKey As RegistryKey = RegKey.CreateSubKey("software\DownloadSeqs")
        'Save the Com Port
        If ComLB.SelectedIndex >= 0 Then
            subKey.SetValue("CommPort", ComLB.Items(ComLB.SelectedIndex).ToString)
            Try
                'Quick test if we can open the port...
                Using MyPort As SerialPort = My.Computer.Ports.OpenSerialPort(ComLB.Items(ComLB.SelectedIndex), 38400, Parity.None)
                    MyPort.Handshake = Handshake.None
                    MyPort.DtrEnable = False 'Disable this as it forces a reset.
                End Using
            Catch ex As Exception
            End Try
        End If
        subKey.Close()
        RegKey.Close()
    End Sub

    Private Sub FileName_TextChanged(sender As System.Object, e As System.EventArgs) Handles FileName.TextChanged
        Dim RegKey As RegistryKey = Registry.CurrentUser
        Dim subKey As RegistryKey = RegKey.CreateSubKey("software\DownloadSeqs")
        'Save the file name
        subKey.SetValue("FileName", FileName.Text)
        subKey.Close()
        RegKey.Close()
    End Sub

    Private Sub Browse_Click(sender As System.Object, e As System.EventArgs) Handles Browse.Click
        ' Set filter for file extension and default file extension 
        OpenFileDialog1.Filter = "EEProm File (*.eep)|*.EEP|PEP CSV files (*.csv)|*.CSV|All Files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.DefaultExt = "EEP"
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FileName.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Download_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Download.Click
        Dim abData(100) As Byte
        Dim abAckReply(1) As Byte
        Dim wNumRead As UInt16

        'Only need one buffer as one way or the other.
        Dim abBuff() As Byte
        Dim wAckCnt As UInt16 = 0
        Dim wDownLoadSize As UInt16 = 0
        Dim bNumSeqDownload As Integer = 0

        For iIndex As Integer = 0 To Me.LVSeqHeaders.Items.Count - 1
            If LVSeqHeaders.Items(iIndex).Checked Then
                bNumSeqDownload += 1
                wDownLoadSize += g_awSeqSizes(iIndex)
            End If
        Next

        If bNumSeqDownload <= 0 Then
            LBTerminal.Items.Add("No items are Checked")
        Else
            Try
                'What port
                'Try to open the serial port
                Using MyPort As SerialPort = My.Computer.Ports.OpenSerialPort(ComLB.Items(ComLB.SelectedIndex), 38400, Parity.None)
                    MyPort.NewLine = vbCr
                    MyPort.Handshake = Handshake.None
                    MyPort.ReadTimeout = 5000 'give 5 seconds timeout on reading data
                    MyPort.BaseStream.Flush()
                    LBTerminal.Items.Add("Start Download")

                    'Start the main Download of X Sequences.  Download size Y

                    Dim wStartBuff As UInt16
                    Dim wSeqLength As UInt16
                    Dim sCmd As String
                    ReDim abBuff(6)
                    wStartBuff = &H100S
                    sCmd = "s " + bNumSeqDownload.ToString + " " + wDownLoadSize.ToString + vbCr
                    MyPort.Write(sCmd)
                    wAckCnt = sCmd.Length

                    Dim wCheckSum As UInt16 = bNumSeqDownload + (wDownLoadSize >> 8) + (wDownLoadSize And 255)
                    abBuff(5) = wCheckSum And 255
                    'Delay a tad?
                    MyPort.BaseStream.Flush()
                    Sleep(25)
                    If (MyPort.BytesToRead >= wAckCnt) Then
                        wNumRead = MyPort.Read(abData, 0, wAckCnt)
                    End If
                    wNumRead = MyPort.Read(abAckReply, 0, 1)
                    'Should receive a checksum byte 
                    If (abAckReply(0) <> (Not abBuff(5))) Then
                        Throw New System.Exception("Main Header Ack Error.")
                    End If
                    LBTerminal.Items.Add("Top Level Info downloaded")

                    Sleep(250)
                    bNumSeqDownload = 0
                    Dim iSeq As Integer
                    'Not try to download the sequences individually
                    For iSeq = 0 To g_NumSeqs - 1
                        If (LVSeqHeaders.Items(iSeq).Checked = True) Then
                            Dim wSpot As UInt16 = wStartBuff
                            wSeqLength = g_awSeqSizes(iSeq)

                            abBuff(0) = bNumSeqDownload
                            abBuff(1) = wStartBuff >> 8
                            abBuff(2) = wStartBuff And 255
                            abBuff(3) = wSeqLength >> 8
                            abBuff(4) = wSeqLength And 255
                            'We can get the real one from the data...
                            wSpot = g_awSeqStart(iSeq)
                            g_abMem(wSpot) = bNumSeqDownload

                            wStartBuff += g_awSeqSizes(iSeq)

                            'Now download the size of the first one.
                            bNumSeqDownload += 1
                            wCheckSum = 0
                            Dim iIndex As Integer
                            For iIndex = 0 To 4
                                wCheckSum = wCheckSum + abBuff(iIndex)
                            Next
                            abBuff(5) = wCheckSum And 255

                            ProgressBar.Minimum = 0
                            ProgressBar.Maximum = wSeqLength + 32
                            ProgressBar.Step = 32 'Incease by number of bytes we complete at a time.
                            ProgressBar.Value = 0
                            LBTerminal.Items.Add("Seq " + LVSeqHeaders.Items(iSeq).SubItems(0).Text + " Start")
                            MyPort.ReadTimeout = 250 'give 250 ms timeout on reading data

                            Sleep(25)


                            MyPort.Write(abBuff, 0, 6)
                            MyPort.BaseStream.Flush()
                            wAckCnt = 6
                            Sleep(25)
                            If (MyPort.BytesToRead >= wAckCnt) Then
                                wNumRead = MyPort.Read(abData, 0, wAckCnt)
                            End If
                            wNumRead = MyPort.Read(abAckReply, 0, 1)
                            'Should receive a checksum byte 
                            If (abAckReply(0) <> (Not abBuff(5))) Then
                                Throw New System.Exception("Seq Header Ack Error.")
                            End If
                            ProgressBar.PerformStep()
                            LBTerminal.Items.Add("Seq " + LVSeqHeaders.Items(iSeq).SubItems(0).Text + " 32 byte buffs")
                            While (wSeqLength >= 32) 'Download 32 byte chunks
                                wCheckSum = 0
                                For iIndex = 0 To 31
                                    wCheckSum = wCheckSum + g_abMem(wSpot + iIndex)
                                Next
                                abBuff(5) = wCheckSum And 255
                                Sleep(10)
                                MyPort.Write(g_abMem, wSpot, 32)
                                MyPort.Write(abBuff, 5, 1)
                                wAckCnt = 33
                                MyPort.BaseStream.Flush()
                                Sleep(10)
                                If MyPort.BytesToRead > 1 And MyPort.BytesToRead < wAckCnt Then
                                    Sleep(25)
                                End If
                                If (MyPort.BytesToRead >= wAckCnt) Then
                                    wNumRead = MyPort.Read(abData, 0, wAckCnt)
                                End If
                                wNumRead = MyPort.Read(abAckReply, 0, 1)
                                'Should receive a checksum byte 
                                If (abAckReply(0) <> (Not abBuff(5))) Then
                                    Throw New System.Exception("Data Ack Error.(" + wSpot.ToString + " " + abAckReply(0).ToString + " " + abBuff(5).ToString + ")")
                                End If

                                'Increment the necessary ram
                                wSpot += 32
                                wSeqLength -= 32
                                ProgressBar.PerformStep() 'Increment by number of bytes we complete at a time.

                                Application.DoEvents() 'Try to update the display some...
                            End While
                            If (wSeqLength > 0) Then
                                wCheckSum = 0
                                For iIndex = 0 To wSeqLength - 1
                                    wCheckSum = wCheckSum + g_abMem(wSpot + iIndex)
                                Next
                                abBuff(5) = wCheckSum And 255
                                Sleep(10)
                                MyPort.Write(g_abMem, wSpot, wSeqLength)
                                MyPort.Write(abBuff, 5, 1) 'Check sum byte
                                wAckCnt = wSeqLength + 1
                                MyPort.BaseStream.Flush()
                                LBTerminal.Items.Add("Seq " + LVSeqHeaders.Items(iSeq).SubItems(0).Text + " Last buff " + wSeqLength.ToString + " Bytes")

                                Sleep(10)
                                If MyPort.BytesToRead > 1 And MyPort.BytesToRead < wAckCnt Then
                                    Sleep(25)
                                End If
                                If (MyPort.BytesToRead >= wAckCnt) Then
                                    wNumRead = MyPort.Read(abData, 0, wAckCnt)
                                    'Would be nice to print out error information but for now just keep on going
                                End If
                                wNumRead = MyPort.Read(abAckReply, 0, 1)
                                'Should receive a checksum byte 
                                If (abAckReply(0) <> (Not abBuff(5))) Then
                                    Throw New System.Exception("Data Ack Error-last.")
                                End If
                            End If

                            ProgressBar.PerformStep() 'Increment by number of bytes we complete at a time.
                            LBTerminal.Items.Add("Seq " + LVSeqHeaders.Items(iSeq).SubItems(0).Text + " downloaded - Wait Final Ack")
                            Application.DoEvents() 'Try to update the display some...
                            MyPort.ReadTimeout = 5000 'give 5 seconds timeout on reading data
                            wNumRead = MyPort.Read(abAckReply, 0, 1)
                            'Should receive a checksum byte 
                            If (abAckReply(0) <> (Not abBuff(5))) Then
                                Throw New System.Exception("Write Sequence Ack Error.")
                            End If
                            LBTerminal.TopIndex = LBTerminal.Items.Add("Seq " + LVSeqHeaders.Items(iSeq).SubItems(0).Text + " downloaded - Completed") - 1

                            Application.DoEvents() 'Try to update the display some...
                            Sleep(25)

                        End If
                    Next
                End Using

            Catch ex As Exception
                LBTerminal.Items.Add("Error in Download:" + ex.Message)
            End Try
        End If

        If (LBTerminal.Items.Count > 0) Then
            LBTerminal.TopIndex = LBTerminal.Items.Count - 1
        End If

        ProgressBar.Value = 0
    End Sub
    Private Sub ReadCSVFile(ByRef fileCSV As StreamReader)
        Dim sLiteral As String
        Dim abPinOrder(32) As Byte 'Order of the different pins
        Dim bTotalPins As Byte
        Dim iIndex As Integer
        Dim bNumSequences As Byte
        Dim wCurSeqStart As UInt16
        'Local bytes to save on the assignment.
        Dim bLoopCnt As Byte
        Dim wPulseWidth As UInt16
        Dim bPrevSeq As Byte
        Dim wTime As UInt16
        Dim bCurSeq As Byte


        'Save the pin order and create the index information real simple:
        'Make assumption that each sequence uses all of the pins for the moment...
        sLiteral = fileCSV.ReadLine() 'Read first line, bytes are padded with ";" delimited
        Dim sParts() As String
        sParts = Split(sLiteral, ";")
        If sParts.Count < 18 Then
            Throw New System.Exception("CSV file format error")
        End If

        'Assume at pos 3 is the first pin value
        bTotalPins = (sParts.Count() - 6) / 2
        For iIndex = 0 To bTotalPins - 1
            abPinOrder(iIndex) = Integer.Parse(Mid(sParts(iIndex + 3), 4), System.Globalization.NumberStyles.Integer)
        Next

        'Now lets allocate the different sequences as needed.
        Dim wPrevSeqHeaderPos As UInt16 = 0 'value not used but for compiler
        bPrevSeq = 255
        bNumSequences = 0
        wCurSeqStart = &H100
        While Not (fileCSV.EndOfStream)
            sLiteral = fileCSV.ReadLine() 'Read next 
            sParts = Split(sLiteral, ";")  'Split up the bytes into HexStrings
            bCurSeq = Integer.Parse(sParts(1), System.Globalization.NumberStyles.Integer)

            'Check if we have a new sequence
            If bCurSeq <> bPrevSeq Then
                'close up the last sequence:
                If (bNumSequences <> 0) Then
                    g_abMem(wPrevSeqHeaderPos + 2) = bLoopCnt
                    g_abMem(wPrevSeqHeaderPos + (bTotalPins * 3) + 3) = wTime >> 8
                    g_abMem(wPrevSeqHeaderPos + (bTotalPins * 3) + 4) = wTime And 255
                End If
                'first lets put in the start point for our next sequence.
                g_abMem(bNumSequences * 2) = wCurSeqStart >> 8
                g_abMem(bNumSequences * 2 + 1) = wCurSeqStart And 255

                bNumSequences += 1
                wPrevSeqHeaderPos = wCurSeqStart
  
                g_abMem(wPrevSeqHeaderPos) = bCurSeq
                g_abMem(wPrevSeqHeaderPos + 1) = bTotalPins
                wCurSeqStart += 3

                For iIndex = 0 To bTotalPins - 1
                    g_abMem(wCurSeqStart) = abPinOrder(iIndex)
                    g_abMem(wCurSeqStart + 1) = 11
                    g_abMem(wCurSeqStart + 2) = 184
                    wCurSeqStart += 3
                Next
                'Set step cnt to 0
                wCurSeqStart += 2
                bPrevSeq = bCurSeq
                bLoopCnt = 0
            End If

            'Read in the pin values shift by 2 for extra information at start.
            For iIndex = 0 To bTotalPins - 1
                Dim sngPW As Single = Single.Parse(Replace(sParts(iIndex + 3), ",", "."), System.Globalization.CultureInfo.InvariantCulture)
                wPulseWidth = (1500 + (sngPW * 166.6) / 16)
                g_abMem(wCurSeqStart) = wPulseWidth >> 8
                g_abMem(wCurSeqStart + 1) = wPulseWidth And 255
                wCurSeqStart += 2
            Next

            'Read in the loop count (time field)
            wTime = Int32.Parse(sParts(sParts.Count - 2))
            g_abMem(wCurSeqStart) = wTime >> 8
            g_abMem(wCurSeqStart + 1) = wTime And 255
            wCurSeqStart += 2
            bLoopCnt += 1
        End While

        'Now the last one
        'close up the last sequence:
        If (bNumSequences <> 0) Then
            g_abMem(wPrevSeqHeaderPos + 2) = bLoopCnt 'Save off the count of how many sequence steps in this sequence
            g_abMem(wPrevSeqHeaderPos + (bTotalPins * 3) + 3) = wTime >> 8
            g_abMem(wPrevSeqHeaderPos + (bTotalPins * 3) + 4) = wTime And 255
        End If

        'Now finish off the main sequence header to include element with number of sequences
        g_abMem(bNumSequences * 2) = 0
        g_abMem(bNumSequences * 2 + 1) = 0

    End Sub
    Private Sub ReadEEPFile(ByRef fileEEP As StreamReader)
        Dim sLiteral As String

        'Upack the information from the EEPROM file. Note right now ignore loop points.

        Dim wAddr As UInt32
        Dim sParts() As String
        Dim iIndex As Integer
        'Read first line which we can ignore
        sLiteral = fileEEP.ReadLine()

        While Not (fileEEP.EndOfStream)
            sLiteral = fileEEP.ReadLine() 'Read next 
            sParts = Split(sLiteral, ";")  'Split up the bytes into HexStrings
            wAddr = Integer.Parse(sParts(0), System.Globalization.NumberStyles.HexNumber) 'Parse the address
            'Possible issue for simulator??  But it are simulating on pick which does wrap around
            'Possiby ignore (Or show odd memory loops
            If wAddr < 32768 Then
                For iIndex = 0 To &HF 'Do assume 16 bytesd
                    g_abMem(wAddr + iIndex) = Integer.Parse(sParts(iIndex + 1), System.Globalization.NumberStyles.HexNumber)
                Next
            End If
        End While

    End Sub


    Private Sub ReadSeqs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadSeqs.Click
        LVSeqHeaders.BeginUpdate()
        LVSeqHeaders.Clear()

        'Set the column header...
        LVSeqHeaders.Columns.Add("Seq #")
        LVSeqHeaders.Columns.Add("Servos")
        LVSeqHeaders.Columns.Add("Steps")
        LVSeqHeaders.Columns.Add("Size")
        g_iSelSeq = -1

        'Attempt to open the file:
        Dim sFileName As String = FileName.Text
        Dim lvItem As ListViewItem
        Dim fileEEP As StreamReader = Nothing
        Try
            Dim bServoCnt As Byte
            Dim wStepCnt As Integer
            Dim wLoop As Integer
            Dim wSeq As Byte

            Dim sFilExt As String = Path.GetExtension(sFileName)
            fileEEP = My.Computer.FileSystem.OpenTextFileReader(sFileName)

            If String.Compare(sFilExt, ".CSV", StringComparison.CurrentCultureIgnoreCase) = 0 Then
                ReadCSVFile(fileEEP)
            Else
                ReadEEPFile(fileEEP)
            End If
            fileEEP.Close()

            g_NumSeqs = 0
            While (g_abMem(g_NumSeqs * 2) <> 0) Or (g_abMem(g_NumSeqs * 2 + 1) <> 0)
                g_awSeqStart(g_NumSeqs) = g_abMem(g_NumSeqs * 2) * 256 + g_abMem(g_NumSeqs * 2 + 1) 'This is start of the first sequence
                g_NumSeqs += 1
            End While
            LBTerminal.Items.Add("Count of Seq: " + g_NumSeqs.ToString)

            For wLoop = 0 To g_NumSeqs - 1
                wSeq = g_abMem(g_awSeqStart(wLoop))
                bServoCnt = g_abMem(g_awSeqStart(wLoop) + 1)
                wStepCnt = g_abMem(g_awSeqStart(wLoop) + 2)
                g_awSeqSizes(wLoop) = 3 + 3 * bServoCnt + 2 * (bServoCnt + 1) * wStepCnt + 2
                LBTerminal.Items.Add("S: " + wSeq.ToString + " Start: " + g_awSeqStart(wLoop).ToString + _
                                     " Servos: " + bServoCnt.ToString + " Steps:" + wStepCnt.ToString + _
                                     " Total bytes: " + g_awSeqSizes(wLoop).ToString)


                lvItem = New ListViewItem
                lvItem.SubItems(0).Text = wSeq.ToString
                lvItem.SubItems.Add(bServoCnt.ToString)
                lvItem.SubItems.Add(wStepCnt.ToString)
                lvItem.SubItems.Add(g_awSeqSizes(wLoop).ToString)
                lvItem.Checked = True
                LVSeqHeaders.Items.Add(lvItem)

            Next
            If (LVSeqHeaders.Items.Count > 0) Then
                LVSeqHeaders.FocusedItem = LVSeqHeaders.Items(0)
                LVSeqHeaders.Items(0).Selected = True
            End If

            Download.Enabled = True
            LVSeqHeaders.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

            'and try to scroll to the end
            If (LBTerminal.Items.Count > 0) Then
                LBTerminal.TopIndex = LBTerminal.Items.Count - 1
            End If

        Catch ex As Exception
            If fileEEP IsNot Nothing Then fileEEP.Close()
            LBTerminal.Items.Add("Error in Loading Sequences:" + ex.Message)
        End Try
        LVSeqHeaders.EndUpdate()

    End Sub

    Private Sub LVSeqHeaders_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LVSeqHeaders.SelectedIndexChanged
        'Will need to bind to one but primary lets make sure that we actually have a valid item selected
        'and we do not already do this one and then go on to list it out.
        Try
            Dim wSeqSelected As Int16 = LVSeqHeaders.FocusedItem.Index
            If (wSeqSelected <> -1) And (wSeqSelected <> g_iSelSeq) Then
                Dim bSeq As Byte = g_abMem(g_awSeqStart(wSeqSelected))
                Dim bServoCnt As Byte = g_abMem(g_awSeqStart(wSeqSelected) + 1)
                Dim wStepCnt As Integer = g_abMem(g_awSeqStart(wSeqSelected) + 2)
                Dim wCurPos As UInt16
                Dim wPW As UInt16
                Dim bStep As Byte
                Dim bPulse As Byte
                Dim wTime As UInt16
                Dim lvItem As ListViewItem


                'Possible but just to be safe, get the end first and then start don't use End
                LVSeqDetails.BeginUpdate()
                LVSeqDetails.Clear()
                LVSeqDetails.Scrollable = True
                g_iSelSeq = wSeqSelected

                LVSeqDetails.Columns.Add("Seq")
                LVSeqDetails.Columns.Add("Time")

                'Set up the list of columns based off of header
                wCurPos = g_awSeqStart(wSeqSelected) + 3
                For bPulse = 0 To bServoCnt - 1
                    wPW = (g_abMem(wCurPos))
                    LVSeqDetails.Columns.Add(wPW.ToString)
                    wCurPos += 3
                Next
                wCurPos += 2

                For bStep = 0 To wStepCnt - 1
                    lvItem = New ListViewItem
                    lvItem.SubItems(0).Text = bStep.ToString
                    'add another column for time
                    lvItem.SubItems.Add("")
                    For bPulse = 1 To bServoCnt
                        wPW = (g_abMem(wCurPos) * 256) + g_abMem(wCurPos + 1)
                        wCurPos += 2
                        lvItem.SubItems.Add(wPW.ToString)
                    Next
                    'Now last item is time
                    wTime = (g_abMem(wCurPos) * 256) + g_abMem(wCurPos + 1)
                    wCurPos += 2

                    lvItem.SubItems(1).Text = wTime.ToString()
                    LVSeqDetails.Items.Add(lvItem)
                Next


                LVSeqDetails.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

                LVSeqDetails.EndUpdate()
            End If
        Catch
            g_iSelSeq = -1
            LVSeqDetails.EndUpdate()
        End Try

    End Sub

    Private Sub CBSeqList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CPBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CPBtn.Click
        If ChangePins.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'Display a secondary dialog and.
            Dim bNewPins As Integer = 0
            While (bNewPins < 32) And (ChangePins.g_abPinOrder(bNewPins) <> 255)
                bNewPins += 1
            End While
            'Lets now loop through all of the sequences and update the pins as necessary.
            'V2.5.2 added some code here, in that too many servos for a sequence can cause something. But only when we are checking the pin order
            If ((g_NumSeqs > 0) And (bNewPins > 0)) Then
                LBTerminal.Items.Add("Updating Pins in sequences")
                'Now go through all of the sequences and update.
                ' Convert the servo header
                Dim nSeq As Integer
                Dim bNumServos, bIndex As Byte
                Dim bSeq As Byte
                Dim wCurPos As UInt16
                Dim bNewValue As Byte
                For nSeq = 0 To (g_NumSeqs - 1)

                    'Here is assumption that if seq is not defined do not edit it...
                    'mostly implies creating a sequence and then editing it...
                    bSeq = g_abMem(g_awSeqStart(nSeq))
                    bNumServos = g_abMem(g_awSeqStart(nSeq) + 1)
                    If (bNewPins >= bNumServos) Then
                        wCurPos = g_awSeqStart(nSeq) + 3
                        For bIndex = 0 To (bNumServos - 1)
                            bNewValue = ChangePins.g_abPinOrder(bIndex)
                            g_abMem(wCurPos) = bNewValue
                            wCurPos += 3
                        Next
                    End If

                Next
                LBTerminal.Items.Add("Updating complete")
                g_iSelSeq = -1
                'In case the current seq number did not changeforce net
                LVSeqHeaders.Items(0).Selected = True
                LVSeqHeaders_SelectedIndexChanged(LVSeqHeaders, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Sub LBTerminal_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LBTerminal.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            LBTerminal.ContextMenuStrip = PMTerminal
        End If
    End Sub

    Private Sub LBTerminalClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LBTerminalClear.Click
        LBTerminal.Items.Clear()
    End Sub

    Private Sub LBTerminalSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LBTerminalSelectAll.Click
        Dim iIndex As Integer
        For iIndex = 0 To LBTerminal.Items.Count - 1
            LBTerminal.SetSelected(iIndex, True)
        Next

    End Sub

    Private Sub LBTerminalCopytoClipBoard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LBTerminalCopytoClipBoard.Click
        Dim iIndex As Integer
        Dim CB As String = ""
        For iIndex = 0 To LBTerminal.Items.Count - 1
            If LBTerminal.GetSelected(iIndex) Then
                CB = CB + LBTerminal.Items(iIndex).ToString + vbCrLf
            End If
        Next
        If CB <> "" Then
            Clipboard.SetDataObject(CB)
        End If
    End Sub

    Private Sub BTTerminal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTTerminal.Click
        If (BTTerminal.Text = "Connect") Then
            'Start the watch thread
            Try
                g_sCommPort = ComLB.Items(ComLB.SelectedIndex)
                BTTerminal.Text = "Disconnect"
                Download.Enabled = False
                CommThread.RunWorkerAsync()
            Catch ex As Exception
                Beep()
                Download.Enabled = True
            End Try

        Else
            'we are disconnected
            BTTerminal.Text = "Connect"
            CommThread.CancelAsync()
        End If
    End Sub

    Delegate Sub SetTextCallback(ByVal [text] As String)

    Sub AddItemToLB(ByVal [text] As String)
        LBTerminal.TopIndex = LBTerminal.Items.Add(text) - 1
    End Sub

    Public Sub AddLineToLBTerminal(ByRef S As String)
        If LBTerminal.InvokeRequired Then
            Dim d As New SetTextCallback(AddressOf AddItemToLB)
            Me.Invoke(d, New Object() {S})
        Else
            LBTerminal.Items.Add(S)
        End If
    End Sub

    Private Sub CommThread_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CommThread.DoWork
        Dim sLiteral As String
        CommThread.ReportProgress(0)
        XBSW.Start()
        'Lets create a decent string reader that is based off of stream for the IO on the serial port.
        'That is to read in data from the serial port                 

        Try
            'Open the port here...
            Using MyPort As SerialPort = My.Computer.Ports.OpenSerialPort(g_sCommPort, 38400, Parity.None)
                MyPort.Handshake = Handshake.None
                MyPort.DtrEnable = False 'Disable this as it forces a reset. 
                MyPort.NewLine = vbCr
                'Cound use older style read but this is testing
                MyPort.ReadTimeout = 200
                While (CommThread.CancellationPending = False)
                    If (g_fSendString) Then
                        g_fSendString = False
                        MyPort.WriteLine(g_sUserInput)
                    End If

                    If MyPort.BytesToRead > 0 Then
                        Try
                            sLiteral = MyPort.ReadLine() 'Read next will block if we have startup problem...
                            AddLineToLBTerminal(sLiteral)
                        Catch
                            Sleep(10)
                        End Try
                    Else
                        Sleep(5) 'Dont just hang
                    End If
                End While
            End Using

        Catch ex As Exception
            AddLineToLBTerminal("Error in Terminal:" + ex.Message)
        End Try
        CommThread.ReportProgress(99)
    End Sub

    Private Sub CommThread_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles CommThread.ProgressChanged
        If (e.ProgressPercentage < 10) Then
            LBTerminal.TopIndex = LBTerminal.Items.Add("*** Thread Start ***") - 1
        ElseIf (e.ProgressPercentage > 90) Then
            LBTerminal.TopIndex = LBTerminal.Items.Add("*** Thread Canceled ***") - 1
            If (BTTerminal.Text = "Disconnect") Then
                BTTerminal.Text = "Connect"
            End If
            Download.Enabled = True
        End If
    End Sub


    Private Sub TBTerminal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TBTerminal.KeyPress
        If e.KeyChar = Chr(13) Then
            g_sUserInput = TBTerminal.Text
            g_fSendString = True
            LBTerminal.Items.Add(">> " + g_sUserInput)
            LBTerminal.TopIndex = LBTerminal.Items.Count - 1
            TBTerminal.Text = ""
            e.Handled = True
        End If
    End Sub
End Class
