Public Class PSTN_Contacts
    ' The grid edits Form1.Contacts itself: added, edited and deleted rows are saved to the contacts
    ' file when the dialog closes, and the pad's list shows them the next time it opens.
    Private Sub PSTN_Contacts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DataGridView1.DataSource = Form1.Contacts
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form1.Contacts.Rows.Add()
    End Sub

    Private Sub PSTN_Contacts_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        DataGridView1.EndEdit()
        BindingContext(Form1.Contacts).EndCurrentEdit()
        Form1.Contacts.WriteXml(Form1.DataFile("Contacts.xml"))
    End Sub
End Class
