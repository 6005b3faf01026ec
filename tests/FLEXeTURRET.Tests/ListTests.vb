' The Dial Pad's contact and history lists, and the PSTN contacts dialog.
Public Class ListTests
    ''' <summary>
    ''' ComboBox1 lists a copy of Contacts behind the placeholder at index 0, so index 1 is the
    ''' first contact in the file and index 2 the second; the box takes the number as written.
    ''' </summary>
    <Fact>
    Sub PickingAContactPutsItsNumberInTheBox()
        OnUi(Sub()
                 Dim Pad = OpenPad()
                 Pad.ComboBox1.SelectedIndex = 2
                 Assert.Equal("212.555.0100", Pad.TextBox1.Text)
                 Pad.ComboBox1.SelectedIndex = 1
                 Assert.Equal("+44 (0)20 7946-0000", Pad.TextBox1.Text)
             End Sub)
    End Sub

    <Fact>
    Sub PickingAHistoryEntryFillsTheBoxAndResetsBothLists()
        OnUi(Sub()
                 OpenPad()
                 ' Each pass dials, releases row 0 with Button2 and opens a fresh pad, because
                 ' BindList copies History only when a pad opens.
                 For Each Number In {"2125550100", "+44 20 7946 0001"}
                     Forms.Dial_Pad.TextBox1.Text = Number
                     Dialled(Sub() Click(Forms.Form1.OtherGroup(5)))
                     ' Button2_Click uses the list index as the row index, which holds because the
                     ' configured rows come first.
                     Forms.Form1.ListBox1.SelectedIndex = 0
                     Forms.Form1.Button2.PerformClick()
                     Forms.Form1.Button1.PerformClick()
                 Next
                 Dim Pad = Forms.Dial_Pad
                 ' Three items: the placeholder and one history row per call.
                 Assert.Equal(3, Pad.ComboBox2.Items.Count)
                 Pad.ComboBox1.SelectedIndex = 1
                 ' Index 1 is History's first row, the first number dialled; picking it is
                 ' expected to reset both lists to their placeholders.
                 Pad.ComboBox2.SelectedIndex = 1
                 Assert.Equal("2125550100", Pad.TextBox1.Text)
                 Assert.Equal({0, 0}, {Pad.ComboBox1.SelectedIndex, Pad.ComboBox2.SelectedIndex})
             End Sub)
    End Sub

    <Fact>
    Sub CallCarriesThePickedContactsName()
        OnUi(Sub()
                 Dim Pad = OpenPad()
                 Pad.ComboBox1.SelectedIndex = 1
                 ' Backspace then 1 turn the contact's +44 (0)20 7946-0000 into +44 (0)20
                 ' 7946-0001, yet column 8 is expected to keep the picked contact's name.
                 Click(Forms.Form1.PSTNGroup(15), Forms.Form1.PSTNGroup(0))
                 Assert.Contains("sips:+442079460001@", Dialled(Sub() Click(Forms.Form1.OtherGroup(5))))
                 Assert.Equal("London Desk", Forms.Form1.dt.Rows(0)(8))
             End Sub)
    End Sub

    <Fact>
    Sub ContactsKeyOpensTheDialogCentredOnThePadAndItsChangesAreSaved()
        ' WriteXml overwrites the contacts file beside the program, so its text is kept here and
        ' written back in Finally.
        Dim File = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Contacts.xml")
        Dim Shipped = IO.File.ReadAllText(File)
        OnUi(Sub()
                 Try
                     Dim Pad = OpenPad()
                     Dim Dialog = Forms.PSTN_Contacts
                     Dim Centre As Point
                     ' The dialog's steps run in its Shown handler; the assertions after the
                     ' Contacts key's click rely on them having run by then.
                     AddHandler Dialog.Shown, Sub()
                                                  Centre = Dialog.Location + New Size(Dialog.Width \ 2, Dialog.Height \ 2)
                                                  Dialog.Button2.PerformClick()
                                                  ' Row 2 is the row Button2 just added after the two
                                                  ' contacts in the file; column 0 is Name.
                                                  Dialog.DataGridView1.Rows(2).Cells(0).Value = "Zurich Desk"
                                                  Dialog.Button1.PerformClick()
                                              End Sub
                     Click(Forms.Form1.PSTNGroup(3))
                     Dim PadCentre = Pad.Location + New Size(Pad.Width \ 2, Pad.Height \ 2)
                     ' Halving an odd width or height in integers can leave the two centres a
                     ' pixel apart.
                     Assert.InRange(Centre.X, PadCentre.X - 1, PadCentre.X + 1)
                     Assert.InRange(Centre.Y, PadCentre.Y - 1, PadCentre.Y + 1)
                     Assert.Contains("<Name>Zurich Desk</Name>", IO.File.ReadAllText(File))
                     Pad.Close()
                     ' Clearing the default instance makes Show run Form1_Load again, which reads
                     ' Contacts.xml from disk, so item 3, after the placeholder and the two first
                     ' contacts, shows the save.
                     Forms.Form1 = Nothing
                     Forms.Form1.Show()
                     Forms.Form1.Button1.PerformClick()
                     Assert.Equal("Zurich Desk", Forms.Dial_Pad.ComboBox1.GetItemText(Forms.Dial_Pad.ComboBox1.Items(3)))
                 Finally
                     IO.File.WriteAllText(File, Shipped)
                 End Try
             End Sub)
    End Sub
End Class
