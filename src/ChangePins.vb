Public Class ChangePins
    ''' <summary>
    ''' Upper bound 32 gives 33 byte slots (0-32), each holding one list entry's pin in list order;
    ''' the reset loops only touch 0-31, so slot 32 changes only when a 33rd entry is parsed.
    ''' </summary>
    Public g_abPinOrder(32) As Byte

    Private Sub ChangePins_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim key As Microsoft.Win32.RegistryKey
        Dim regVal As Object
        Dim strings() As String
        Dim index As Integer

        ' CreateSubKey opens the key, or creates it on first run; a missing value then reads as
        ' Nothing and the list keeps its designer items.
        key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("software\DownloadSeqs")
        regVal = key.GetValue("ChangePinOrder")
        If regVal <> Nothing Then
            ' The saved value is the comma-joined list written by OK_Button_Click, so "3,1,2"
            ' reloads as three items.
            strings = Split(regVal.ToString, ",")
            Me.LBPins.Items.Clear()
            For index = 0 To strings.Count - 1
                LBPins.Items.Add(strings(index).ToString)
            Next index
            Me.PinNum.Text = ""

        End If
        key.Close()
        Microsoft.Win32.Registry.CurrentUser.Close()

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim key As Microsoft.Win32.RegistryKey
        Dim outstr As String = ""
        Dim index As Integer

        key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("software\DownloadSeqs")

        ' Slots are preset to FF so any slot past the end of the list reads FF after a successful
        ' parse.
        For index = 0 To 31
            g_abPinOrder(index) = &HFF
        Next index

        Try
            If (Me.LBPins.Items.Count > 0) Then
                ' The first item starts the saved string without a leading comma; each later item
                ' is appended after a comma.
                outstr = Me.LBPins.Items.Item(0).ToString
                ' A non-numeric item, a value outside 0-255 or more items than slots throws: every
                ' slot falls back to FF, the error is shown and the dialog stays open with the saved
                ' list unchanged.
                g_abPinOrder(0) = CByte(Integer.Parse(Me.LBPins.Items.Item(0).ToString, System.Globalization.NumberStyles.Integer))
                For index = 1 To Me.LBPins.Items.Count - 1
                    outstr = outstr & "," & Me.LBPins.Items.Item(index).ToString
                    g_abPinOrder(index) = CByte(Integer.Parse(Me.LBPins.Items.Item(index).ToString, System.Globalization.NumberStyles.Integer))
                Next index

            End If
        Catch ex As Exception
            ' The reset is repeated so slots parsed before the failing item don't stay behind.
            For index = 0 To 31
                Me.g_abPinOrder(index) = &HFF
            Next index
            key.Close()
            MsgBox("Error in Pin list:" + ex.Message)
            Exit Sub
        End Try

        ' The registry is written only after every item has parsed; an empty list saves an empty
        ' string.
        key.SetValue("ChangePinOrder", outstr)
        key.Close()
        Microsoft.Win32.Registry.CurrentUser.Close()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel leaves the registry value and g_abPinOrder as they were.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Dim strings() As String
        Dim index As Integer

        ' Semicolons take priority: commas are split only when no semicolon is present, so "1,2;3"
        ' adds "1,2" and "3". Empty text adds one empty item, and nothing is validated until OK.
        strings = Split(Me.PinNum.Text, ";")
        If strings.Count = 1 Then
            strings = Split(Me.PinNum.Text, ",")
        End If

        For index = 0 To strings.Count - 1
            Me.LBPins.Items.Add(strings(index).ToString)
        Next index
        Me.PinNum.Text = ""
    End Sub

    Private Sub BtnRepl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRepl.Click
        Dim strings() As String
        Dim index As Integer
        Dim repl_index As Integer

        strings = Split(Me.PinNum.Text, ";")
        If strings.Count = 1 Then
            strings = Split(Me.PinNum.Text, ",")
        End If

        ' Replacement starts at the selected item and overwrites following items in turn,
        ' appending once past the end: with [a,b,c] and b selected, "x;y;z" gives a,x,y,z.
        repl_index = Me.LBPins.SelectedIndex
        For index = 0 To strings.Count - 1
            If (repl_index < Me.LBPins.Items.Count) Then
                Me.LBPins.Items.RemoveAt(repl_index)
                Me.LBPins.Items.Insert(repl_index, strings(index).ToString)
            Else
                Me.LBPins.Items.Add(strings(index).ToString)
            End If
            repl_index = repl_index + 1
        Next index
        Me.PinNum.Text = ""
    End Sub

    Private Sub LBPins_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBPins.SelectedIndexChanged
        ' Copying the selected item into PinNum lets it be edited and put back with Replace;
        ' Remove and Replace are enabled only while something is selected.
        If Me.LBPins.SelectedIndex <> -1 Then
            Me.PinNum.Text = Me.LBPins.Items.Item(Me.LBPins.SelectedIndex).ToString
            Me.BtnRemove.Enabled = True
            Me.BtnRepl.Enabled = True
        Else
            Me.BtnRemove.Enabled = False
            Me.BtnRepl.Enabled = False
        End If
    End Sub

    Private Sub BtnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRemove.Click
        If Me.LBPins.SelectedIndex <> -1 Then
            ' Removal changes only the list; g_abPinOrder and the registry follow at OK.
            Me.LBPins.Items.RemoveAt(Me.LBPins.SelectedIndex)
        End If
    End Sub

End Class
