' The Dial Pad's own jobs: opening, layout, keypad, keyboard, hover, closing and errors.
Public Class PadTests
    ''' <summary>
    ''' The keys' resting back colour, which the highlight tests expect them to return to, with
    ''' white text.
    ''' </summary>
    Shared ReadOnly Idle As Color = Color.FromArgb(61, 60, 57)

    <Fact>
    Sub StartOpensMainWindowWithItsConnections()
        OnUi(Sub()
                 ' Clearing the default Form1 lets OnCreateMainForm, a protected member reached by
                 ' reflection, build a fresh one and make it MainForm.
                 Forms.Form1 = Nothing
                 Dim App As New FLEXeTURRET.My.MyApplication
                 Dim Hidden = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                 GetType(FLEXeTURRET.My.MyApplication).GetMethod("OnCreateMainForm", Hidden).Invoke(App, Nothing)
                 Assert.Same(Forms.Form1, GetType(FLEXeTURRET.My.MyApplication).GetProperty("MainForm", Hidden).GetValue(App))
                 Forms.Form1.Show()
                 ' Form1_Load pads the rows read from Connections.xml with idle rows up to 48.
                 Assert.Equal(48, Forms.Form1.dt.Rows.Count)
                 ' Only rows with column 7 set are listed; each line ends in six spaces because
                 ' columns 5 and 8 default to empty strings.
                 Assert.Equal({"Trading Desk A   From 2001   Line 0   State 0      ", "Trading Desk B   From 2002   Line 0   State 0      "}, Forms.Form1.ListBox1.Items.Cast(Of String)())
             End Sub)
    End Sub

    <Fact>
    Sub OpensAtSavedPlaceWithEmptyBoxAndOpensAgain()
        OnUi(Sub()
                 SetSetting("PSTNAttributes", "500;450;100;120")
                 Dim Pad = OpenPad()
                 ' 500;450;100;120 is width;height;top;left, giving X 120 and Y 100.
                 Assert.Equal(New Rectangle(120, 100, 500, 450), Pad.Bounds)
                 Assert.Same(Pad, Forms.Form1.PSTNGroup(15).Parent)
                 ' The Call key's left edge is expected at 30 percent of the pad's width, 150
                 ' here.
                 Assert.Equal(Pad.Width * 0.3, Forms.Form1.OtherGroup(5).Left)
                 Assert.Equal({0, 0}, {Pad.ComboBox1.SelectedIndex, Pad.ComboBox2.SelectedIndex})
                 Assert.Equal("", Pad.TextBox1.Text)
                 Pad.Close()
                 Forms.Form1.Button1.PerformClick()
                 Assert.True(Forms.Dial_Pad.Visible)
                 ' The closed pad was disposed, so the default instance is a new form, and the
                 ' keys Button1_Click rebuilt belong to it.
                 Assert.NotSame(Pad, Forms.Dial_Pad)
                 Assert.Same(Forms.Dial_Pad, Forms.Form1.PSTNGroup(0).Parent)
                 Assert.Equal(0, Forms.Dial_Pad.ComboBox1.SelectedIndex)
             End Sub)
    End Sub

    <Fact>
    Sub TopOfMinusOneKeepsSizeAndOffScreenFallsBack()
        OnUi(Sub()
                 ' A top of -1 is expected to keep the saved size, and a place far off screen to
                 ' fall back to 430 by 415.
                 SetSetting("PSTNAttributes", "520;460;-1;0")
                 Assert.Equal(New Size(520, 460), OpenPad().Size)
                 SetSetting("PSTNAttributes", "600;500;5000;5000")
                 Assert.Equal(New Size(430, 415), OpenPad().Size)
             End Sub)
    End Sub

    <Fact>
    Sub ResizingLaysKeysOutWithStepFonts()
        OnUi(Sub()
                 SetSetting("PSTNAttributes", "430;415;0;0")
                 Dim Pad = OpenPad()
                 Dim Key = Forms.Form1.PSTNGroup(5)
                 ' PSTNGroup(5) is the 5 key, second row and second column of the four-wide grid;
                 ' the fonts step from 8 to 12 to 16 rather than scale smoothly.
                 Assert.Equal({64, 46, 8.0F}, {Key.Width, Key.Height, Key.Font.Size})
                 Pad.Size = New Size(700, 600)
                 Assert.Equal({112, 83, 12.0F}, {Key.Width, Key.Height, Key.Font.Size})
                 ' 210 is 0.3 of the 700 width, where the grid starts; the second column lies a
                 ' 6-pixel gap and one 112-wide key further.
                 Assert.Equal(210 + 6 + 112, Key.Left)
                 Pad.Width = 1000
                 Assert.Equal({164, 16.0F, 16.0F}, {Key.Width, Key.Font.Size, Forms.Form1.OtherGroup(0).Font.Size})
             End Sub)
    End Sub

    <Fact>
    Sub KeypadEditsTheNumberAtTheCaret()
        OnUi(Sub()
                 Dim Pad = OpenPad()
                 Dim Keys = Forms.Form1.PSTNGroup
                 ' Redial starts as an empty string, so with no call yet the box stays empty.
                 Click(Keys(7))
                 Assert.Equal("", Pad.TextBox1.Text)
                 ' The indices follow the key names in Button1_Click: 0 to 2 are 1 to 3, 4 to 6
                 ' are 4 to 6, 8 to 10 are 7 to 9, and 13 is 0.
                 Click(Keys(0), Keys(1), Keys(2), Keys(4), Keys(5), Keys(6), Keys(8), Keys(9), Keys(10), Keys(13))
                 Assert.Equal("1234567890", Pad.TextBox1.Text)
                 Pad.TextBox1.SelectionStart = 2
                 ' Backspace removes the character before the caret: at 2 the 2 goes and the caret
                 ' moves to 1, while at 0 nothing changes.
                 Click(Keys(15))
                 Assert.Equal("134567890", Pad.TextBox1.Text)
                 Assert.Equal(1, Pad.TextBox1.SelectionStart)
                 Pad.TextBox1.SelectionStart = 0
                 Click(Keys(15))
                 Assert.Equal("134567890", Pad.TextBox1.Text)
                 Pad.ComboBox1.SelectedIndex = 1
                 ' Clear empties the box and sends the contact list back to its placeholder.
                 Click(Keys(11))
                 Assert.Equal("", Pad.TextBox1.Text)
                 Assert.Equal(0, Pad.ComboBox1.SelectedIndex)
             End Sub)
    End Sub

    <Fact>
    Sub KeyboardLightsKeysAndReturnDials()
        OnUi(Sub()
                 Dim Pad = OpenPad()
                 Dim Key = Forms.Form1.PSTNGroup(8)
                 ' NumPad7 lights key 8, whose text is 7, until the key is released.
                 Raise(Pad, "OnKeyDown", New KeyEventArgs(Keys.NumPad7))
                 Assert.Equal({Color.YellowGreen, Color.Black}, {Key.BackColor, Key.ForeColor})
                 Raise(Pad, "OnKeyUp", New KeyEventArgs(Keys.NumPad7))
                 Assert.Equal({Idle, Color.White}, {Key.BackColor, Key.ForeColor})
                 Pad.TextBox1.Text = "2125550100"
                 ' Return dials like the Call key; the expected name belongs to the contact
                 ' written 212.555.0100, whose digits match the typed number.
                 Dim Output = Dialled(Sub() Raise(Pad, "OnKeyDown", New KeyEventArgs(Keys.Return)))
                 Assert.Contains("sips:+2125550100@localhost:5061", Output)
                 Assert.Equal("New York Desk", Forms.Form1.dt.Rows(0)(8))
             End Sub)
    End Sub

    <Fact>
    Sub KeysLightWhileTheMouseIsOverThem()
        OnUi(Sub()
                 OpenPad()
                 ' The keypad keys and the other keys have separate hover handlers, so one key
                 ' from each group is checked.
                 For Each Key In {Forms.Form1.PSTNGroup(9), Forms.Form1.OtherGroup(5)}
                     Raise(Key, "OnMouseEnter")
                     Assert.Equal({Color.YellowGreen, Color.Black}, {Key.BackColor, Key.ForeColor})
                     Raise(Key, "OnMouseLeave")
                     Assert.Equal({Idle, Color.White}, {Key.BackColor, Key.ForeColor})
                 Next
             End Sub)
    End Sub

    <Fact>
    Sub CloseIconSavesSizeAndPlaceForTheNextOpening()
        OnUi(Sub()
                 SetSetting("PSTNAttributes", "430;415;0;0")
                 Dim Pad = OpenPad()
                 ' X 90 and Y 80 save as 610;520;80;90, top before left, and the next pad opens on
                 ' the same rectangle.
                 Pad.Bounds = New Rectangle(90, 80, 610, 520)
                 Click(Pad.PictureBox9)
                 Assert.True(Pad.IsDisposed)
                 Assert.Equal("610;520;80;90", Setting("PSTNAttributes"))
                 Forms.Form1.Button1.PerformClick()
                 Assert.Equal(New Rectangle(90, 80, 610, 520), Forms.Dial_Pad.Bounds)
             End Sub)
    End Sub

    <Fact>
    Sub UnexpectedErrorsAreQueuedLoggedAndCloseTheProgram()
        OnUi(Sub()
                 OpenPad()
                 Dim Main = Forms.Form1
                 Dim Failure As Exception = Nothing
                 ' Throwing and catching first gives the exception a stack trace, which the queued
                 ' Code 10 entry and the log line end with.
                 Try
                     Throw New InvalidOperationException("broken job")
                 Catch Ex As Exception
                     Failure = Ex
                 End Try
                 ' OnThreadException raises the UI-thread error event; the test expects an Error
                 ' entry first in EventQueue, a log line and every form closed.
                 System.Windows.Forms.Application.OnThreadException(Failure)
                 Assert.Equal({"Error", "Code 10 " & Failure.StackTrace, "trader1"}, {Main.EventQueue.Rows(0)(0), Main.EventQueue.Rows(0)(1), Main.EventQueue.Rows(0)(25)})
                 Assert.EndsWith("Error " & Failure.StackTrace & Environment.NewLine, IO.File.ReadAllText(Main.DataFile("EventLog.txt")))
                 Assert.Empty(System.Windows.Forms.Application.OpenForms)

                 OpenPad()
                 Main = Forms.Form1
                 ' The AppDomain's UnhandledException handlers are read through reflection; Single
                 ' requires exactly one of them to be declared by Dial_Pad, which is then called
                 ' with IsTerminating False.
                 Dim Registered = CType(GetType(AppDomain).GetField("UnhandledException", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(AppDomain.CurrentDomain), UnhandledExceptionEventHandler)
                 Registered.GetInvocationList().Single(Function(Handler) Handler.Method.DeclaringType Is GetType(Dial_Pad)).DynamicInvoke(Nothing, New UnhandledExceptionEventArgs(Failure, False))
                 ' This path queues Code 09 with the exception's full ToString rather than its
                 ' stack trace alone.
                 Assert.Equal({"Error", "Code 09 " & Failure.ToString}, {Main.EventQueue.Rows(0)(0), Main.EventQueue.Rows(0)(1)})
                 Assert.EndsWith("Error " & Failure.ToString & Environment.NewLine, IO.File.ReadAllText(Main.DataFile("EventLog.txt")))
                 Assert.Empty(System.Windows.Forms.Application.OpenForms)
             End Sub)
    End Sub
End Class
