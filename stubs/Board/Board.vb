'Stand-in for the servo controller board that DownloadSeqs talks to over a serial port.
'It does the board's work on the bytes it receives: a line "s <count> <size>" starts a download
'of count sequences into its memory, which it then writes as an .EEP file; any other line is
'answered back as the terminal.  Usage: mono Board.exe <serial port> <eep file>
Imports System.IO
Imports System.IO.Ports

Module Board
    Private g_abMem(&H7FFF) As Byte
    Private g_Port As SerialPort
    Private g_sEEPFile As String

    Sub Main(ByVal args() As String)
        g_sEEPFile = args(1)
        g_Port = New SerialPort(args(0), 38400, Parity.None)
        g_Port.Handshake = Handshake.None
        g_Port.Open()
        Dim sLine As String = ""
        Do
            Dim iByte As Integer = g_Port.ReadByte()
            If iByte <> 13 Then
                sLine &= ChrW(iByte)
            Else
                Dim sParts() As String = Split(sLine, " ")
                If sParts.Length = 3 AndAlso sParts(0) = "s" AndAlso IsNumeric(sParts(1)) AndAlso IsNumeric(sParts(2)) Then
                    Download(CInt(sParts(1)), CInt(sParts(2)))
                Else
                    g_Port.Write(sLine & vbCr)
                End If
                sLine = ""
            End If
        Loop
    End Sub

    'Each sequence comes as a 6 byte header (index, start, length, checksum), then its bytes in
    'blocks of 32 each followed by a checksum byte; every part is acknowledged with the complement
    'of the checksum of what was received, and a stored sequence with that of its last block.
    Private Sub Download(ByVal iCount As Integer, ByVal iSize As Integer)
        Dim abHeader(5) As Byte
        Dim iSum, iIndex As Integer
        Array.Clear(g_abMem, 0, g_abMem.Length)
        Acknowledge(iCount + (iSize >> 8) + (iSize And 255))
        For iSeq As Integer = 0 To iCount - 1
            iSum = 0
            For iIndex = 0 To 5
                abHeader(iIndex) = g_Port.ReadByte()
                If iIndex < 5 Then iSum += abHeader(iIndex)
            Next
            Acknowledge(iSum)
            Dim wStart As Integer = abHeader(1) * 256 + abHeader(2)
            Dim wLength As Integer = abHeader(3) * 256 + abHeader(4)
            g_abMem(abHeader(0) * 2) = abHeader(1)
            g_abMem(abHeader(0) * 2 + 1) = abHeader(2)
            Dim wDone As Integer = 0
            While wDone < wLength
                iSum = 0
                For iIndex = 0 To Math.Min(32, wLength - wDone) - 1
                    g_abMem(wStart + wDone) = g_Port.ReadByte()
                    iSum += g_abMem(wStart + wDone)
                    wDone += 1
                Next
                g_Port.ReadByte() 'the program's checksum byte; the answer is from what was received
                Acknowledge(iSum)
            End While
            'Store the image (the table ends with the cleared entry after the last sequence); this
            'takes the board a while, and the program waits up to 5 s for the answer.
            WriteEEPFile()
            Threading.Thread.Sleep(100)
            Acknowledge(iSum)
        Next
    End Sub

    Private Sub Acknowledge(ByVal iSum As Integer)
        g_Port.Write(New Byte() {Not CByte(iSum And 255)}, 0, 1)
    End Sub

    'The memory as ReadEEPFile reads it: a first line, then an address and 16 hex bytes a line.
    Private Sub WriteEEPFile()
        Using fileEEP As New StreamWriter(g_sEEPFile)
            fileEEP.WriteLine("Board stand-in EEPROM image")
            For wAddr As Integer = 0 To g_abMem.Length - 1 Step 16
                fileEEP.Write(wAddr.ToString("X4"))
                For iIndex As Integer = 0 To 15
                    fileEEP.Write(";" & g_abMem(wAddr + iIndex).ToString("X2"))
                Next
                fileEEP.WriteLine()
            Next
        End Using
    End Sub
End Module
