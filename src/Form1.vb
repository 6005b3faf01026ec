Public Class Form1
    ' ======================================================================================================================
    ' What the Dial Pad reads and sets
    ' ======================================================================================================================
    Public PSTNGroup(15) As Label
    Public OtherGroup(5) As Label
    Public ApplicationInitiated As Boolean
    Public UserId As String
    Public OutGoing As String
    Public VOIPPort As String
    Public SpeedDialNum(5) As String
    Public Redial As String = ""
    Public CurLine As Integer
    Public BoxRecording As Boolean
    Public Ringingout As Boolean
    Public dt As New DataTable("Connection")
    Public Contacts As New DataTable("Contact")
    Public History As New DataTable("History")
    Public EventQueue As New DataTable("Event")
    Public AbtoPhone As New SIPVoipSDK.SipPhone
    Public PhoneConfig As SIPVoipSDK.IConfig = AbtoPhone.Config
    Dim RingTone As Media.SoundPlayer

    ' The data files ship beside the program.
    Public Function DataFile(ByVal Name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name)
    End Function

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Settings = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings
        UserId = Settings("UserId").Value
        OutGoing = Settings("OutGoing").Value
        VOIPPort = Settings("VOIPPort").Value
        For I = 1 To 5
            SpeedDialNum(I) = Settings("SpeedDial" & I).Value
        Next

        ' The connections: 48 rows of 41 columns, the configured ones first, the others idle. Columns 2
        ' (line), 3 (call state), 24 (SIP account index) and 30 (mute flag) are numbers, the rest text;
        ' a column that the data file leaves out gets its default, as the pad compares them all.
        For I = 0 To 40
            Dim Numeric As Boolean = I = 2 Or I = 3 Or I = 24 Or I = 30
            dt.Columns.Add("Col" & I, If(Numeric, GetType(Integer), GetType(String))).DefaultValue = If(Numeric, 0, "")
        Next
        dt.ReadXml(DataFile("Connections.xml"))
        For I = dt.Rows.Count To 47
            dt.Rows.Add()
        Next
        For Each Row As DataRow In dt.Rows
            For Each Column As DataColumn In dt.Columns
                If IsDBNull(Row(Column)) Then Row(Column) = Column.DefaultValue
            Next
        Next

        For Each Column In {"Name", "Number", "Company"}
            Contacts.Columns.Add(Column).DefaultValue = ""
        Next
        Contacts.Columns.Add("Id", GetType(Integer)).AutoIncrement = True
        Contacts.ReadXml(DataFile("Contacts.xml"))
        History.Columns.Add("Text")
        History.Columns.Add("Number")
        For I = 0 To 25
            EventQueue.Columns.Add()
        Next

        RingTone = New Media.SoundPlayer(DataFile("RingOut.wav"))
        PageDisplay()
        ApplicationInitiated = True
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Application.OpenForms.OfType(Of Dial_Pad).Any() Then Exit Sub
        ' The pad's constructor already lays the keys out, so they exist before it does. Labels take no
        ' focus, so typing stays in the number box.
        Dim Names() As String = Split("1,2,3,Contacts,4,5,6,Redial,7,8,9,Clear,,0,,Backspace", ",")
        For I = 0 To 21
            Dim Key As New Label With {.BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleCenter}
            If I < 16 Then PSTNGroup(I) = Key Else OtherGroup(I - 16) = Key
            Key.Text = If(I < 16, Names(I), If(I = 21, "Call", SpeedDialNum(I - 15)))
        Next
        For Each Key In PSTNGroup
            AddHandler Key.Click, AddressOf Dial_Pad.MouseClickEvent
            AddHandler Key.MouseEnter, AddressOf Dial_Pad.MouseEnterEvent
            AddHandler Key.MouseLeave, AddressOf Dial_Pad.MouseLeaveEvent
        Next
        For Each Key In OtherGroup
            AddHandler Key.Click, AddressOf Dial_Pad.OtherClickEvent
            AddHandler Key.MouseEnter, AddressOf Dial_Pad.OtherEnterEvent
            AddHandler Key.MouseLeave, AddressOf Dial_Pad.OtherLeaveEvent
        Next
        Dial_Pad.Controls.AddRange(PSTNGroup)
        Dial_Pad.Controls.AddRange(OtherGroup)
        BindList(Dial_Pad.ComboBox1, Contacts, "Contacts", "Id")
        BindList(Dial_Pad.ComboBox2, History, "History", "Number")
        Dial_Pad.Show()
    End Sub

    ' Release ends the call of the connection picked in the list, and frees its row and line.
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        Dim Row As DataRow = dt.Rows(ListBox1.SelectedIndex)
        AbtoPhone.HangUp(Row(2))
        Row(2) = 0
        Row(3) = 0
        RingOut(False)
        PageDisplay()
    End Sub

    ' A list shows the table's first column after a placeholder entry, which the pad treats as index 0.
    Private Sub BindList(ByVal List As ComboBox, ByVal Table As DataTable, ByVal Placeholder As String, ByVal Value As String)
        Dim Items As DataTable = Table.Copy()
        Dim Row As DataRow = Items.NewRow()
        Row(0) = Placeholder
        Items.Rows.InsertAt(Row, 0)
        List.DisplayMember = Items.Columns(0).ColumnName
        List.ValueMember = Value
        List.DataSource = Items
    End Sub

    ' Each configured connection with its call.
    Public Sub PageDisplay()
        ListBox1.Items.Clear()
        For Each Row As DataRow In dt.Rows
            If Row(7) <> "" Then ListBox1.Items.Add(Row(7) & "   From " & Row(4) & "   Line " & Row(2) & "   State " & Row(3) & "   " & Row(5) & "   " & Row(8))
        Next
    End Sub

    ' The lowest line that no call holds; a row in state 0, 5, 6 or 7 holds none.
    Public Function SelectLine() As Integer
        Dim Held As New List(Of Integer)
        For Each Row As DataRow In dt.Rows
            Select Case Row(3)
                Case 0, 5, 6, 7
                Case Else
                    Held.Add(Row(2))
            End Select
        Next
        SelectLine = 1
        Do While Held.Contains(SelectLine)
            SelectLine += 1
        Loop
    End Function

    Public Sub RingOut(ByVal Ring As Boolean)
        If Ring Then RingTone.PlayLooping() Else RingTone.Stop()
        Ringingout = Ring
    End Sub

    Public Sub EventLog(ByVal Text As String)
        IO.File.AppendAllText(DataFile("EventLog.txt"), Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Text & Environment.NewLine)
    End Sub

    Public Sub DoClose()
        Application.Exit()
    End Sub
End Class
