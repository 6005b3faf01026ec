' Placing a call from the Dial Pad: Call key, speed dial, and the branches the call rests on.
Public Class CallTests
    ''' <summary>
    ''' OtherGroup(5) is the Call key, since Button1_Click gives key 21 the text Call and 21 - 16 =
    ''' 5; Dialled captures what SipPhone.StartCall2 writes to the console.
    ''' </summary>
    <Fact>
    Sub CallKeyPlacesTheCallAndRedialGivesItBack()
        OnUi(Sub()
                 SetSetting("PSTNAttributes", "430;415;0;0")
                 Dim Pad = OpenPad()
                 Dim Main = Forms.Form1
                 Pad.Location = New Point(40, 30)
                 ' The address keeps the plus but drops spaces, brackets, the hyphen and the
                 ' bracketed 0, so +44 (0)20 7946-0000 becomes +442079460000; the logged invite
                 ' and column 5 hold it without the plus.
                 Pad.TextBox1.Text = "+44 (0)20 7946-0000"
                 Dim Output As String = Nothing
                 Dim Log = Logged(Sub() Output = Dialled(Sub() Click(Main.OtherGroup(5))))
                 ' Line:1 comes from SelectLine: after loading, every row is in state 0 and holds
                 ' no line, so the lowest free line is 1.
                 Assert.Equal("StartCall2 sips:+442079460000@localhost:5061 Line:1", Output.Trim())
                 Assert.Equal({"Call Initiated Connection: Trading Desk A Line:1", "SIP Invite To: sips:442079460000@localhost:5061 From:2001"}, Log)
                 Assert.True(Pad.IsDisposed)
                 ' PSTNAttributes reads width;height;top;left, so the pad moved to (40, 30) saves
                 ' top 30, then left 40, when the call closes it.
                 Assert.Equal("430;415;30;40", Setting("PSTNAttributes"))
                 ' This is PageDisplay's line: column 7, From column 4, Line column 2, State
                 ' column 3, then columns 5 and 8.
                 Assert.Equal("Trading Desk A   From 2001   Line 1   State 2   442079460000   London Desk", Main.ListBox1.Items(0))
                 Assert.Equal({Now.ToString("dd MMM HH:mm") & " Outgoing +44 (0)20 7946-0000", "+44 (0)20 7946-0000"}, Main.History.Rows(0).ItemArray)
                 Assert.True(Main.Ringingout)
                 ' The call disposed the pad, so Button1's open-pad check passes and a new pad is
                 ' built; PSTNGroup(7) is Redial, which must bring back the number as typed.
                 Main.Button1.PerformClick()
                 Click(Main.PSTNGroup(7))
                 Assert.Equal("+44 (0)20 7946-0000", Forms.Dial_Pad.TextBox1.Text)
             End Sub)
    End Sub

    <Fact>
    Sub SpeedDialKeyDialsItsNumberAtOnce()
        OnUi(Sub()
                 OpenPad()
                 ' OtherGroup(2) is key 18, whose text is SpeedDialNum(18 - 15), the SpeedDial3
                 ' setting.
                 Dim Key = Forms.Form1.OtherGroup(2)
                 Assert.Equal("212 555 0103", Key.Text)
                 Assert.Contains("sips:+2125550103@localhost:5061", Dialled(Sub() Click(Key)))
                 Assert.Equal("2125550103", Forms.Form1.dt.Rows(0)(8))
             End Sub)
    End Sub

    <Fact>
    Sub EmptyBoxOrBusyRowPlacesNoCallAndKeepsThePadOpen()
        OnUi(Sub()
                 Dim Pad = OpenPad()
                 Assert.Empty(Dialled(Sub() Click(Forms.Form1.OtherGroup(5))))
                 Assert.True(Pad.Visible)
                 ' Calls go on row 0, the first configured connection; state 2 marks it busy, so
                 ' even a valid number places no call and writes no history.
                 Forms.Form1.dt.Rows(0)(3) = 2
                 Pad.TextBox1.Text = "2125550100"
                 Assert.Empty(Dialled(Sub() Click(Forms.Form1.OtherGroup(5))))
                 Assert.True(Pad.Visible)
                 Assert.Empty(Forms.Form1.History.Rows)
             End Sub)
    End Sub

    <Fact>
    Sub NumberThatIsNotNumericReleasesTheRow()
        OnUi(Sub()
                 Dim Pad = OpenPad()
                 ' Clearing the list first shows that releasing the row rebuilt it through
                 ' PageDisplay, which lists just the two configured rows.
                 Forms.Form1.ListBox1.Items.Clear()
                 Pad.TextBox1.Text = "12ab"
                 Assert.Empty(Dialled(Sub() Click(Forms.Form1.OtherGroup(5))))
                 Assert.True(Pad.IsDisposed)
                 Assert.Equal({0, 0}, {Forms.Form1.dt.Rows(0)(2), Forms.Form1.dt.Rows(0)(3)})
                 Assert.Empty(Forms.Form1.History.Rows)
                 Assert.Equal(2, Forms.Form1.ListBox1.Items.Count)
             End Sub)
    End Sub

    <Fact>
    Sub DiallingHoldsConnectedCallsUnmutesAndStopsRecording()
        OnUi(Sub()
                 SetSetting("RecordingEnabled", "true")
                 Try
                     Dim Pad = OpenPad()
                     Dim Main = Forms.Form1
                     Dim Held = Main.dt.Rows(1)
                     Held(2) = 1
                     Held(3) = 3
                     Held(30) = 1
                     Main.AbtoPhone.RecordMuted = SIPVoipSDK.VARIANT_BOOL.VARIANT_TRUE
                     Main.BoxRecording = True
                     For Each Indicator In {Main.Label84, Main.Label89, Main.Label90}
                         Indicator.Visible = True
                     Next
                     Main.Timer10.Enabled = True
                     Pad.TextBox1.Text = "2125550100"
                     Dim Output As String = Nothing
                     Dim Log = Logged(Sub() Output = Dialled(Sub() Click(Main.OtherGroup(5))))
                     Assert.Equal({4, 0}, {Held(3), Held(30)})
                     Assert.Equal(SIPVoipSDK.VARIANT_BOOL.VARIANT_FALSE, Main.AbtoPhone.RecordMuted)
                     Assert.Equal({False, False, False, False, False}, {Main.Label84.Visible, Main.Label89.Visible, Main.Label90.Visible, Main.Timer10.Enabled, Main.BoxRecording})
                     Assert.Equal({"Stop Recording Connection:Trading Desk B", "Application Hold Call Connection:Trading Desk B Line:1", "Stop Recording Box"}, Log.Take(3))
                     Assert.EndsWith("Line:2", Output.Trim())
                     Assert.Equal(2, Main.dt.Rows(0)(2))
                 Finally
                     ' SetSetting saves to the program's config file, which every test reads, so
                     ' recording is switched off again even when an assertion fails.
                     SetSetting("RecordingEnabled", "false")
                 End Try
             End Sub)
    End Sub
End Class
