' Shows a borderless, resizable dial pad for typing a number and placing an outgoing call. The
' pad's sixteen keypad buttons and six speed-dial/call buttons live in Form1's PSTNGroup and
' OtherGroup arrays; this form sizes and places them, colours them on hover and keypress, and
' turns clicks into edits of TextBox1. Its size and position are kept in the PSTNAttributes app
' setting as "width;height;top;left", read by ScreenPosition on Load and written back when the
' close picture is clicked or a call is started. DoCall reserves a row in Form1.dt for the
' outgoing account, holds active calls, stops recordings, picks a line, cleans up the number and
' starts a SIPS call, then labels the row with a contact name. A shared constructor registers
' process-wide exception handlers that log the error and shut the application down.
Imports System.Configuration
Imports System.Xml.XPath
Imports System.Threading
Imports System.Threading.Thread
Imports System.Media
Imports System.Security.Permissions
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports SIPVoipSDK
Public Class Dial_Pad


    ' ======================================================================================================================
    ' Screen Move
    ' ======================================================================================================================

    Public Const WM_NCLBUTTONDOWN As Integer = &HA1
    Public Const HT_CAPTION As Integer = &H2

    <DllImportAttribute("user32.dll")> _
    Public Shared Function SendMessage(ByVal hWnd As IntPtr, _
                                        ByVal Msg As Integer, _
                                        ByVal wParam As Integer, _
                                        ByVal lParam As Integer) As Integer
    End Function

    <DllImportAttribute("user32.dll")> _
    Public Shared Function ReleaseCapture() As Boolean
    End Function

    ''' <summary>
    ''' Lets the header label, panel and picture drag the window. ReleaseCapture must come first,
    ''' because otherwise the control that took the click keeps mouse capture and the drag never
    ''' starts. Only the left button does this.
    ''' </summary>
    Private Sub Header_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label1.MouseDown, Panel1.MouseDown, PictureBox1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HT_CAPTION, 0)
        End If
    End Sub


    ' ======================================================================================================================
    ' General handlers  
    ' ======================================================================================================================

    Shared Sub New()
        ' The handlers serve the whole program, so they are registered once.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf MYExnHandler
        ' Application.ThreadException catches exceptions raised on the UI message loop, while
        ' UnhandledException covers those that escape on any other thread.
        AddHandler Application.ThreadException, AddressOf MYThreadHandler
    End Sub

    ''' <summary>
    ''' Logs the full exception text to both EventQueue and EventLog, then closes the application
    ''' through Form1.DoClose. ExceptionObject is typed Object and is converted to Exception here.
    ''' </summary>
    Private Shared Sub MYExnHandler(sender As Object, e As System.UnhandledExceptionEventArgs)
        ' This should not happen but just in case ! 
        Dim ex As Exception = e.ExceptionObject
        Form1.EventQueue.Rows.Add("Error", "Code 09 " & ex.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", Form1.UserId)
        Form1.EventLog("Error " & ex.ToString)
        Form1.DoClose() 'Shutdown application
    End Sub
    ''' <summary>
    ''' Unlike the domain handler, this one logs only the stack trace and not the exception message,
    ''' and then also shuts down through DoClose.
    ''' </summary>
    Private Shared Sub MYThreadHandler(sender As Object, e As System.Threading.ThreadExceptionEventArgs)
        ' This should not happen but just in case ! 
        Form1.EventQueue.Rows.Add("Error", "Code 10 " & e.Exception.StackTrace.ToString, "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", Form1.UserId)
        Form1.EventLog("Error " & e.Exception.StackTrace.ToString)
        Form1.DoClose() 'Shutdown application
    End Sub

    ''' <summary>
    ''' Clearing the WS_CAPTION bits removes the title bar, while WS_THICKFRAME keeps a sizing
    ''' border so the user can still resize. Each resize then reaches LayoutPanel through
    ''' Dial_Pad_Resize.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = cp.Style And Not &HC00000 ' WS_CAPTION
            cp.Style = cp.Style Or &H40000 ' WS_THICKFRAME
            Return cp
        End Get
    End Property


    ' ======================================================================================================================
    '  
    ' ======================================================================================================================
    Dim Font1 As New Font("Sans Serif", 8, FontStyle.Regular)
    Dim Font2 As New Font("Sans Serif", 12, FontStyle.Regular)
    Dim Font3 As New Font("Sans Serif", 16, FontStyle.Regular)
    Dim Font4 As New Font("Sans Serif", 20, FontStyle.Regular)
    Dim Font5 As New Font("Sans Serif", 24, FontStyle.Regular)

    ''' <summary>
    ''' Reads PSTNAttributes as width;height;top;left and accepts it only if that rectangle fits
    ''' wholly in one screen's working area. A top of -1 is tested as 0 and means "apply the size
    ''' but keep the default location". For example, "430;415;-1;0" tests the rectangle
    ''' (0,0,430,415), sets the size and leaves Top/Left untouched. If the rectangle is off every
    ''' screen, the form falls back to 430 by 415. The fields are converted implicitly to Integer,
    ''' so they must be whole numbers.
    ''' </summary>
    Public Sub ScreenPosition()
        ' The array is replaced by the Split result, so the setting must hold at least four fields
        ' or indexing fails.
        Dim PSTNAttributes(4) As String
        ' ======================================================================================================================
        ' Establish screen position 
        ' ======================================================================================================================
        Dim Config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        PSTNAttributes = Config.AppSettings.Settings("PSTNAttributes").Value.Split(";")
        If IsOnScreen(PSTNAttributes(3), If(PSTNAttributes(2) = "-1", 0, PSTNAttributes(2)), PSTNAttributes(0), PSTNAttributes(1)) Then
            Me.Width = PSTNAttributes(0)
            Me.Height = PSTNAttributes(1)
            If PSTNAttributes(2) <> "-1" Then
                Me.Top = PSTNAttributes(2)
                Me.Left = PSTNAttributes(3)
            End If
        Else
            Me.Width = 430
            Me.Height = 415
        End If
    End Sub

    ''' <summary>
    ''' Returns true only when the whole rectangle lies inside a single screen's working area, which
    ''' excludes the taskbar. A window straddling two monitors therefore counts as off-screen.
    ''' </summary>
    Public Function IsOnScreen(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer) As Boolean
        Dim formRectangle = New Rectangle(Left, Top, Width, Height)
        For Each oneScreen As Screen In Screen.AllScreens
            If oneScreen.WorkingArea.Contains(formRectangle) Then
                Return True
            End If
        Next

        Return False
    End Function


    ''' <summary>
    ''' Derives every button size from the form size. The left 30 percent holds OtherGroup 0 to 4
    ''' stacked vertically, and the rest holds a 4x4 PSTNGroup grid with OtherGroup(5) as a
    ''' full-width fifth row. For example, at 430 by 415: Pwidth = 129, BWidth = (430-129-25-18)/4 =
    ''' 64.5, and BHeight = (415-140-22-24)/5 = 45.8. Assigning these to Integer rounds to even,
    ''' giving 64 and 46.
    ''' </summary>
    Private Sub LayoutPanel()
        Dim BWidth As Integer
        Dim BHeight As Integer
        Dim ptop As Integer
        Dim pleft As Integer
        Dim phgap As Integer
        Dim pvgap As Integer
        Dim Pwidth As Integer

        Dim PHeight As Integer = Me.Height
        Dim TWidth As Integer = Me.Width


        'PSTN Buttons - 4 coloumns x 4 Rows
        'Other Buttons 3 Columns x 3 Rows
        Pwidth = Me.Width * 0.3
        phgap = 6
        pvgap = 6
        ' Leaves 140 px above the first button row; all rows are offset from this.
        Dim UpPanel As Integer = 30 + 110
        BWidth = (TWidth - Pwidth - 25 - (phgap * 3)) / 4
        BHeight = (PHeight - UpPanel - 22 - (pvgap * 4)) / 5

        ' OtherGroup 0 to 4 use the same row pitch as the grid, so each lines up with a keypad
        ' row. Index 5 sits in the fifth row at Pwidth and is four buttons plus three gaps wide,
        ' so it spans the grid exactly.
        For I = 0 To 5
            Form1.OtherGroup(I).Height = BHeight
            If I <> 5 Then
                Form1.OtherGroup(I).Top = UpPanel + (pvgap * I) + (BHeight * I)
                Form1.OtherGroup(I).Left = 8
                Form1.OtherGroup(I).Width = Pwidth - (phgap * 2) - 2
            End If
            If I = 5 Then
                Form1.OtherGroup(I).Left = Pwidth
                Form1.OtherGroup(I).Top = UpPanel + (pvgap * 4) + (BHeight * 4)
                Form1.OtherGroup(I).Width = (BWidth * 4) + (phgap * 3)
            End If

            ' Font size steps with button width: under 100 px uses Font1 (8 pt), under 150 uses
            ' Font2 (12 pt), and wider buttons use Font3 (16 pt). At 64 px the 8 pt font is used.
            If BWidth < 100 Then
                Form1.OtherGroup(I).Font = Font1
            Else
                If BWidth < 150 Then
                    Form1.OtherGroup(I).Font = Font2
                Else
                    Form1.OtherGroup(I).Font = Font3
                End If
            End If
        Next

        ' Each index maps to column I Mod 4 and row I \ 4. With the 430 by 415 numbers, index 6 is
        ' column 2, row 1: Left = 129 + 12 + 128 = 269 and Top = 140 + 6 + 46 = 192.
        For I = 0 To 15
            Form1.PSTNGroup(I).Width = BWidth
            Form1.PSTNGroup(I).Height = BHeight

            If BWidth < 100 Then
                Form1.PSTNGroup(I).Font = Font1
            Else
                If BWidth < 150 Then
                    Form1.PSTNGroup(I).Font = Font2
                Else
                    Form1.PSTNGroup(I).Font = Font3
                End If
            End If
            If I Mod 4 = 0 Then
                Form1.PSTNGroup(I).Left = Pwidth
            End If
            If I Mod 4 = 1 Then
                Form1.PSTNGroup(I).Left = Pwidth + (phgap * 1) + (BWidth * 1)
            End If
            If I Mod 4 = 2 Then
                Form1.PSTNGroup(I).Left = Pwidth + (phgap * 2) + (BWidth * 2)
            End If
            If I Mod 4 = 3 Then
                Form1.PSTNGroup(I).Left = Pwidth + (phgap * 3) + (BWidth * 3)
            End If
            If I \ 4 = 0 Then
                Form1.PSTNGroup(I).Top = UpPanel
            End If
            If I \ 4 = 1 Then
                Form1.PSTNGroup(I).Top = UpPanel + (pvgap * 1) + (BHeight * 1)
            End If
            If I \ 4 = 2 Then
                Form1.PSTNGroup(I).Top = UpPanel + (pvgap * 2) + (BHeight * 2)
            End If
            If I \ 4 = 3 Then
                Form1.PSTNGroup(I).Top = UpPanel + (pvgap * 3) + (BHeight * 3)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Finds the sender in PSTNGroup by reference identity and highlights it. A sender that is not
    ''' in the array changes nothing.
    ''' </summary>
    Public Sub MouseEnterEvent(sender As Object, e As EventArgs)
        For i = 0 To 15
            If sender Is Form1.PSTNGroup(i) Then
                Form1.PSTNGroup(i).BackColor = Color.YellowGreen
                Form1.PSTNGroup(i).ForeColor = Color.Black
                Exit For
            End If
        Next

    End Sub
    Public Sub MouseLeaveEvent(sender As Object, e As EventArgs)
        For i = 0 To 15
            If sender Is Form1.PSTNGroup(i) Then
                ' FromArgb(61, 60, 57) is the same idle colour LoadPage gives every button, so
                ' leaving restores the loaded look.
                Form1.PSTNGroup(i).BackColor = System.Drawing.Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(i).ForeColor = Color.White
                Exit For
            End If
        Next

    End Sub


    Public Sub OtherEnterEvent(sender As Object, e As EventArgs)
        For i = 0 To 5
            If sender Is Form1.OtherGroup(i) Then
                Form1.OtherGroup(i).BackColor = Color.YellowGreen
                Form1.OtherGroup(i).ForeColor = Color.Black
                Exit For
            End If
        Next

    End Sub
    Public Sub OtherLeaveEvent(sender As Object, e As EventArgs)
        For i = 0 To 5
            If sender Is Form1.OtherGroup(i) Then
                Form1.OtherGroup(i).BackColor = System.Drawing.Color.FromArgb(61, 60, 57)
                Form1.OtherGroup(i).ForeColor = Color.White
                Exit For
            End If

        Next

    End Sub

    ''' <summary>
    ''' Index 5 dials whatever is in TextBox1. Indexes 0 to 4 first overwrite the text with
    ''' SpeedDialNum(i + 1), which is one-based, and then dial straight away.
    ''' </summary>
    Public Sub OtherClickEvent(sender As Object, e As EventArgs)
        ' This is only configured for speed dial
        For i = 0 To 5
            If sender Is Form1.OtherGroup(i) Then
                If i = 5 Then
                    'Call button
                    DoCall()
                Else
                    TextBox1.Text = Form1.SpeedDialNum(i + 1)
                    DoCall()
                End If
                Exit For
            End If

        Next

    End Sub

    Public Sub MouseClickEvent(sender As Object, e As EventArgs)
        Dim I As Integer
        Dim Caret As Integer
        For i = 0 To 15
            If sender Is Form1.PSTNGroup(i) Then
                Select Case i

                    Case 0
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "1")
                        TextBox1.SelectionStart = Caret + 1
                    Case 1
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "2")
                        TextBox1.SelectionStart = Caret + 1
                    Case 2
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "3")
                        TextBox1.SelectionStart = Caret + 1
                    Case 3
                        ' Opens the contacts form modally, centred over this pad.
                        PSTN_Contacts.StartPosition = FormStartPosition.CenterParent
                        PSTN_Contacts.ShowDialog(Me)
                    Case 4
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "4")
                        TextBox1.SelectionStart = Caret + 1
                    Case 5
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "5")
                        TextBox1.SelectionStart = Caret + 1
                    Case 6
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "6")
                        TextBox1.SelectionStart = Caret + 1
                    Case 7
                        ' Redial replaces the whole text with the last dialled string, but only
                        ' when one exists.
                        If Form1.Redial <> "" Then
                            TextBox1.Text = Form1.Redial
                        End If
                    Case 8
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "7")
                        TextBox1.SelectionStart = Caret + 1
                    Case 9
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "8")
                        TextBox1.SelectionStart = Caret + 1
                    Case 10
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "9")
                        TextBox1.SelectionStart = Caret + 1
                    ' Clearing also resets ComboBox1 to item 0, which the combo handler and DoCall
                    ' treat as "no contact chosen".
                    Case 11
                        TextBox1.Text = ""
                        ComboBox1.SelectedIndex = 0
                    Case 12

                    Case 13
                        Caret = TextBox1.SelectionStart
                        TextBox1.Text = TextBox1.Text.Insert(Caret, "0")
                        TextBox1.SelectionStart = Caret + 1
                    Case 14

                    Case 15
                        ' Removes the character just before the caret. At position 0 there is
                        ' nothing to remove and nothing happens.
                        Caret = TextBox1.SelectionStart
                        If Caret > 0 Then
                            ' remove character
                            TextBox1.Text = TextBox1.Text.Remove(Caret - 1, 1)
                            TextBox1.SelectionStart = Caret - 1
                        End If
                End Select
                Exit For
            End If
        Next

    End Sub


    ''' <summary>
    ''' ScreenPosition runs before Show so the form first appears at the saved size. Setting each
    ''' combo to DropDownList and index 0 fires its SelectedIndexChanged handler, which only moves
    ''' the caret at index 0. LayoutPanel runs last, because it depends on the final Width and
    ''' Height.
    ''' </summary>
    Private Sub LoadPage(ByVal sender As System.Object, ByVal e As System.EventArgs) _
  Handles MyBase.Load
        ScreenPosition()
        Me.Show()

        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.SelectedIndex = 0

        ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox2.SelectedIndex = 0

        ' The pad always opens with an empty number.
        TextBox1.Text = ""
        TextBox1.Focus()
        For I = 0 To 5
            Form1.OtherGroup(I).BackColor = System.Drawing.Color.FromArgb(61, 60, 57)
            Form1.OtherGroup(I).ForeColor = Color.White
        Next
        For I = 0 To 15
            Form1.PSTNGroup(I).BackColor = System.Drawing.Color.FromArgb(61, 60, 57)
            Form1.PSTNGroup(I).ForeColor = Color.White
        Next

        Me.BackColor = Color.DimGray

        LayoutPanel()

    End Sub

    ''' <summary>
    ''' Saves the geometry in the same width;height;top;left order that ScreenPosition reads, then
    ''' closes. RefreshSection drops the cached appSettings so the next ConfigurationManager read
    ''' sees the new value.
    ''' </summary>
    Private Sub PictureBox9_Click(sender As Object, e As EventArgs) Handles PictureBox9.Click
        Dim Config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        Config.AppSettings.Settings("PSTNAttributes").Value = Me.Width & ";" & Me.Height & ";" & Me.Top & ";" & Me.Left
        Config.Save(ConfigurationSaveMode.Modified)
        ConfigurationManager.RefreshSection("appSettings")
        Me.Close()
    End Sub


    ''' <summary>
    ''' Key presses only light the matching button; Enter dials. The digit-to-index map follows the
    ''' grid, skipping the contacts and redial cells. That is why 4 to 6 map to 4, 5, 6, 7 to 9 map
    ''' to 8, 9, 10, and 0 maps to 13. D1 to D0 are the top-row keys and NumPad1 to NumPad0 the
    ''' numeric-pad keys.
    ''' </summary>
    Private Sub Dial_Pad_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Dim keybuf As String

        TextBox1.Focus()

        keybuf = e.KeyCode.ToString

        Select Case keybuf
            Case "NumPad1", "D1"
                Form1.PSTNGroup(0).BackColor = Color.YellowGreen
                Form1.PSTNGroup(0).ForeColor = Color.Black

            Case "NumPad2", "D2"
                Form1.PSTNGroup(1).BackColor = Color.YellowGreen
                Form1.PSTNGroup(1).ForeColor = Color.Black

            Case "NumPad3", "D3"
                Form1.PSTNGroup(2).BackColor = Color.YellowGreen
                Form1.PSTNGroup(2).ForeColor = Color.Black
                Exit Sub
            Case "NumPad4", "D4"
                Form1.PSTNGroup(4).BackColor = Color.YellowGreen
                Form1.PSTNGroup(4).ForeColor = Color.Black
            Case "NumPad5", "D5"
                Form1.PSTNGroup(5).BackColor = Color.YellowGreen
                Form1.PSTNGroup(5).ForeColor = Color.Black

            Case "NumPad6", "D6"
                Form1.PSTNGroup(6).BackColor = Color.YellowGreen
                Form1.PSTNGroup(6).ForeColor = Color.Black
                Exit Sub
            Case "NumPad7", "D7"
                Form1.PSTNGroup(8).BackColor = Color.YellowGreen
                Form1.PSTNGroup(8).ForeColor = Color.Black

            Case "NumPad8", "D8"
                Form1.PSTNGroup(9).BackColor = Color.YellowGreen
                Form1.PSTNGroup(9).ForeColor = Color.Black
            Case "NumPad9", "D9"
                Form1.PSTNGroup(10).BackColor = Color.YellowGreen
                Form1.PSTNGroup(10).ForeColor = Color.Black
            Case "NumPad0", "D0"
                Form1.PSTNGroup(13).BackColor = Color.YellowGreen
                Form1.PSTNGroup(13).ForeColor = Color.Black
            Case "Return", "Enter"
                DoCall()
            Case Else
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Restores the idle colour for the same indexes that KeyDown lit. Enter has no branch here
    ''' because it is never highlighted.
    ''' </summary>
    Private Sub Dial_Pad_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        Dim keybuf As String
        keybuf = e.KeyCode.ToString

        Select Case keybuf
            Case "NumPad1", "D1"
                Form1.PSTNGroup(0).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(0).ForeColor = Color.White
                Exit Sub
            Case "NumPad2", "D2"
                Form1.PSTNGroup(1).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(1).ForeColor = Color.White
                Exit Sub
            Case "NumPad3", "D3"
                Form1.PSTNGroup(2).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(2).ForeColor = Color.White
                Exit Sub
            Case "NumPad4", "D4"
                Form1.PSTNGroup(4).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(4).ForeColor = Color.White
                Exit Sub
            Case "NumPad5", "D5"
                Form1.PSTNGroup(5).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(5).ForeColor = Color.White
                Exit Sub
            Case "NumPad6", "D6"
                Form1.PSTNGroup(6).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(6).ForeColor = Color.White
                Exit Sub
            Case "NumPad7", "D7"
                Form1.PSTNGroup(8).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(8).ForeColor = Color.White
                Exit Sub
            Case "NumPad8", "D8"
                Form1.PSTNGroup(9).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(9).ForeColor = Color.White
                Exit Sub
            Case "NumPad9", "D9"
                Form1.PSTNGroup(10).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(10).ForeColor = Color.White
                Exit Sub
            Case "NumPad0", "D0"
                Form1.PSTNGroup(13).BackColor = Color.FromArgb(61, 60, 57)
                Form1.PSTNGroup(13).ForeColor = Color.White
                Exit Sub

        End Select
    End Sub

    ''' <summary>
    ''' Does nothing when the text is empty. It uses the first of the 48 dt rows whose column 4
    ''' equals Form1.OutGoing; if none matches, FreeRow stays 0. The call proceeds only when that
    ''' row's column 3 state is 0, 5, 6 or 7. The form is saved and closed first, but the rest of
    ''' the method still runs, since Close does not end it.
    ''' </summary>
    Protected Sub DoCall()
        Dim Config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        Dim FreeLine As Integer
        Dim FreeRow As Integer
        Dim selected As String
        Dim ContactFound As Boolean

        ' user pressed dial button
        If TextBox1.Text <> "" Then
            ' Look for first call that is idle with a available line ( line specified)
            For I = 0 To 47
                ' Form1.dt must have at least 48 rows, or this loop fails.
                If Form1.dt.Rows(I).Item(4) = Form1.OutGoing Then
                    FreeRow = I
                    Exit For
                End If
            Next
            If Form1.dt.Rows(FreeRow).Item(3) = 0 Or Form1.dt.Rows(FreeRow).Item(3) = 5 Or Form1.dt.Rows(FreeRow).Item(3) = 6 Or Form1.dt.Rows(FreeRow).Item(3) = 7 Then
                Config.AppSettings.Settings("PSTNAttributes").Value = Me.Width & ";" & Me.Height & ";" & Me.Top & ";" & Me.Left
                Config.Save(ConfigurationSaveMode.Modified)
                ConfigurationManager.RefreshSection("appSettings")
                Me.Close()
                ' clicking dial button will put any current call on hold
                For I = 0 To 47
                    ' Each row in state 3 moves to state 4. If its column 30 flag is 1,
                    ' RecordMuted is cleared and the flag reset. When recording is enabled,
                    ' StopRecording is called once for each such row.
                    If Form1.dt.Rows(I).Item(3) = 3 Then
                        Form1.dt.Rows(I).Item(3) = 4
                        If Form1.dt.Rows(I).Item(30) = 1 Then
                            Form1.AbtoPhone.RecordMuted = VARIANT_BOOL.VARIANT_FALSE
                            Form1.dt.Rows(I).Item(30) = 0
                            Form1.Label84.Visible = False
                        End If

                        If Config.AppSettings.Settings("RecordingEnabled").Value = "true" Then
                            ' we are recording ! 
                            Form1.AbtoPhone.StopRecording()
                            Form1.Label89.Visible = False
                            Form1.Timer10.Enabled = False
                            Form1.EventLog("Stop Recording Connection:" & Form1.dt.Rows(I).Item(7))
                        End If


                        Form1.EventLog("Application Hold Call Connection:" & Form1.dt.Rows(I).Item(7) & " Line:" & Form1.dt.Rows(I).Item(2))
                    End If
                Next

                ' The box recording has its own flag and is stopped separately from per-call
                ' recording.
                If Form1.BoxRecording Then
                    Form1.AbtoPhone.StopRecording()
                    Form1.BoxRecording = False
                    Form1.Label90.Visible = False
                    Form1.Timer10.Enabled = False
                    Form1.EventLog("Stop Recording Box")
                End If


                ' Find free line
                FreeLine = Form1.SelectLine
                ' The chosen line is made current before the call starts, so StartCall2 uses it.
                ' Writing the line and state 2 into the row reserves it for this call.
                Form1.AbtoPhone.SetCurrentLine(FreeLine)
                Form1.CurLine = FreeLine
                Form1.dt.Rows(FreeRow).Item(2) = FreeLine
                Form1.dt.Rows(FreeRow).Item(3) = 2


                ' Audio devices are reapplied from settings on every call. The row's column 24
                ' selects the SIP account, and ApplyConfig must follow these changes and precede
                ' StartCall2.
                Form1.PhoneConfig.ActivePlaybackDevice = Config.AppSettings.Settings("Speaker").Value
                Form1.PhoneConfig.ActiveRecordDevice = Config.AppSettings.Settings("Microphone").Value

                ' Setting up Active calling SIP server 
                Form1.PhoneConfig.ExSipAccount_SetDefaultIdx(Form1.dt.Rows(FreeRow).Item(24))
                Form1.AbtoPhone.ApplyConfig()


                ' Normalises the number: removes +, spaces, -, x, X, dots and "(0)", then drops a
                ' leading "00". For example, "+12 (0)34 5-67" becomes "1234567", and "0012 34"
                ' becomes "1234".
                Dim DialTo As String = TextBox1.Text
                DialTo = Replace(DialTo, "+", "")
                DialTo = Replace(DialTo, " ", "")
                DialTo = Replace(DialTo, "-", "")
                DialTo = Replace(DialTo, "x", "")
                DialTo = Replace(DialTo, "X", "")
                DialTo = Replace(DialTo, ".", "")
                DialTo = Replace(DialTo, "(0)", "")
                If Mid(DialTo, 1, 2) = "00" Then
                    DialTo = Mid(DialTo, 3, Len(DialTo) - 2)
                End If


                If IsNumeric(DialTo) Then
                    ' Redial and History keep the text as typed, not the normalised digits.
                    Form1.Redial = TextBox1.Text
                    Form1.History.Rows.Add(Now.ToString("dd MMM HH:mm") & " Outgoing " & TextBox1.Text, TextBox1.Text)

                    ' Put all the connection in the SIP string for a SIP call
                    Form1.AbtoPhone.StartCall2("sips:" & Form1.dt.Rows(FreeRow).Item(40) & DialTo & "@" & Form1.dt.Rows(FreeRow).Item(14) & ":5061")
                    Form1.dt.Rows(FreeRow).Item(5) = DialTo


                    ' Column 8 gets the display name. A contact chosen in ComboBox1 wins;
                    ' otherwise each contact's column 1 number is normalised exactly as DialTo
                    ' was, and the first equal one supplies its column 0 name. If nothing matches,
                    ' the digits themselves are used. The two normalisations must stay identical,
                    ' or known contacts stop matching.
                    If ComboBox1.SelectedIndex > 0 Then
                        Form1.dt.Rows(FreeRow).Item(8) = ComboBox1.Text
                    Else

                        ContactFound = False
                        For I = 0 To Form1.Contacts.Rows.Count - 1
                            selected = Form1.Contacts.Rows(I).Item(1)
                            selected = Replace(selected, "+", "")
                            selected = Replace(selected, " ", "")
                            selected = Replace(selected, "-", "")
                            selected = Replace(selected, "x", "")
                            selected = Replace(selected, "X", "")
                            selected = Replace(selected, ".", "")
                            selected = Replace(selected, "(0)", "")
                            If Mid(selected, 1, 2) = "00" Then
                                selected = Mid(selected, 3, Len(selected) - 2)
                            End If
                            ' we have a match ver num

                            If selected = DialTo Then
                                Form1.dt.Rows(FreeRow).Item(8) = Form1.Contacts.Rows(I).Item(0)
                                ContactFound = True
                                Exit For
                            End If
                        Next

                        If Not ContactFound Then
                            Form1.dt.Rows(FreeRow).Item(8) = DialTo
                        End If
                    End If
                    Form1.EventLog("Call Initiated Connection: " & Form1.dt.Rows(FreeRow).Item(7) & " Line:" & Form1.dt.Rows(FreeRow).Item(2))
                    Form1.EventLog("SIP Invite To: sips:" & Trim(Form1.dt.Rows(FreeRow).Item(5)) & "@" & Form1.dt.Rows(FreeRow).Item(14) & ":" & Trim(Form1.VOIPPort) & " From:" & Form1.dt.Rows(FreeRow).Item(4))


                    ' Column 39 holds the account's provider type. For one value, RingOut(True)
                    ' starts only if Ringingout is not already set, so a running ring-out is not
                    ' restarted. The other listed value takes no action.
                    Select Case Form1.dt.Rows(FreeRow).Item(39)
                        Case "SKYPE Connect"
                            If Not Form1.Ringingout Then Form1.RingOut(True)

                        Case "Ring Central"


                    End Select

                Else
                    Form1.dt.Rows(FreeRow).Item(2) = 0
                    Form1.dt.Rows(FreeRow).Item(3) = 0
                End If
                ' The main page is redrawn whether or not the call was placed.
                Form1.PageDisplay()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Index 0 means no contact. Otherwise, the contact whose column 3 equals SelectedValue
    ''' supplies its column 1 number, and the caret goes to the end so further digits append.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged


        ' just select and push to edit box ! 
        If ComboBox1.SelectedIndex > 0 Then
            For I = 0 To Form1.Contacts.Rows.Count - 1
                If Form1.Contacts.Rows(I).Item(3) = ComboBox1.SelectedValue Then
                    TextBox1.Text = Form1.Contacts.Rows(I).Item(1)
                    Exit For
                End If

            Next

        End If
        TextBox1.SelectionStart = TextBox1.Text.Length
        TextBox1.Focus()

    End Sub
    ''' <summary>
    ''' Copies the chosen value straight into the number, then resets both combos to 0. Setting
    ''' ComboBox2 to 0 re-enters this handler, which at index 0 only moves the caret. Resetting
    ''' ComboBox1 stops DoCall from using a stale contact name.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged

        If ComboBox2.SelectedIndex > 0 Then
            TextBox1.Text = ComboBox2.SelectedValue
            ComboBox1.SelectedIndex = 0
            ComboBox2.SelectedIndex = 0


        End If
        TextBox1.SelectionStart = TextBox1.Text.Length
        TextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Closing either drop-down returns focus to the number box, with the caret at the end.
    ''' </summary>
    Private Sub ComboBox1_DropDownClosed(sender As Object, e As EventArgs) Handles ComboBox1.DropDownClosed
        TextBox1.SelectionStart = TextBox1.Text.Length
        TextBox1.Focus()
    End Sub
    Private Sub ComboBox2_DropDownClosed(sender As Object, e As EventArgs) Handles ComboBox2.DropDownClosed
        TextBox1.SelectionStart = TextBox1.Text.Length
        TextBox1.Focus()
    End Sub
    ''' <summary>
    ''' Layout runs only once Form1.ApplicationInitiated is true. Resizes before that are ignored,
    ''' and LoadPage calls LayoutPanel itself after sizing.
    ''' </summary>
    Private Sub Dial_Pad_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If Form1.ApplicationInitiated Then
            LayoutPanel()
        End If
    End Sub
End Class
