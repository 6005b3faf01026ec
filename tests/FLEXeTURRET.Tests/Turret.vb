<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives the program's windows for the tests as a user's clicks and keys reach them, all on one
' thread: the program's default instances (My.Forms) belong to the thread that made them.
Module Turret
    Private ReadOnly Work As New Concurrent.BlockingCollection(Of Action)
    Private Worker As Threading.Thread

    ' Runs the steps on the windows' thread and passes on what failed there.
    Sub OnUi(ByVal Steps As Action)
        If Worker Is Nothing Then
            Worker = New Threading.Thread(Sub()
                                              For Each Item In Work.GetConsumingEnumerable()
                                                  Item()
                                              Next
                                          End Sub) With {.IsBackground = True}
            Worker.Start()
        End If
        Dim Failure As Exception = Nothing
        Dim Done As New Threading.ManualResetEventSlim
        Work.Add(Sub()
                     Try
                         Steps()
                     Catch Ex As Exception
                         Failure = Ex
                     End Try
                     Done.Set()
                 End Sub)
        Done.Wait()
        If Failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(Failure).Throw()
    End Sub

    ' A fresh main window as the program shows it, and the Dial Pad opened from its button.
    Function OpenPad() As Dial_Pad
        Forms.Dial_Pad = Nothing
        Forms.Form1 = Nothing
        Forms.Form1.Show()
        Forms.Form1.Button1.PerformClick()
        Return Forms.Dial_Pad
    End Function

    ' Raises a control's event as its window does: OnClick, OnMouseEnter, OnKeyDown and the like.
    Sub Raise(ByVal Target As Control, ByVal Name As String, Optional ByVal e As EventArgs = Nothing)
        Target.GetType().GetMethod(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Target, {If(e, EventArgs.Empty)})
    End Sub

    Sub Click(ByVal ParamArray Keys() As Control)
        For Each Key In Keys
            Raise(Key, "OnClick")
        Next
    End Sub

    Function Setting(ByVal Name As String) As String
        Return ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).AppSettings.Settings(Name).Value
    End Function

    Sub SetSetting(ByVal Name As String, ByVal Value As String)
        Dim Config = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
        Config.AppSettings.Settings(Name).Value = Value
        Config.Save(ConfigurationSaveMode.Modified)
        ConfigurationManager.RefreshSection("appSettings")
    End Sub

    ' The event log's lines written while the steps ran, without their time stamps.
    Function Logged(ByVal Steps As Action) As String()
        Dim File = Forms.Form1.DataFile("EventLog.txt")
        Dim Before = If(IO.File.Exists(File), IO.File.ReadAllLines(File).Length, 0)
        Steps()
        Return IO.File.ReadAllLines(File).Skip(Before).Select(Function(Line) Line.Substring(20)).ToArray()
    End Function

    ' What the SIP engine was told to dial while the steps ran.
    Function Dialled(ByVal Steps As Action) As String
        Dim Before = Console.Out
        Dim Out As New IO.StringWriter
        Console.SetOut(Out)
        Try
            Steps()
        Finally
            Console.SetOut(Before)
        End Try
        Return Out.ToString()
    End Function
End Module
