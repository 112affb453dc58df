' A form built in code with fields tagged MANDATORY, one inside a GroupBox, and a button that
' colours and checks them, then writes them to a text file and mails that file.
Module Example
    Private ReadOnly library As New RENRIRA.MyLibrary

    Public Sub Main()
        Dim form As New Form With {.Text = "RENRIRA example", .Width = 320, .Height = 230}
        Dim nameBox As New TextBox With {.Tag = "MANDATORY", .Left = 10, .Top = 10, .Width = 280}
        Dim mailBox As New TextBox With {.Tag = "MANDATORY", .Left = 10, .Top = 40, .Width = 280, .Text = "someone@example.org"}
        Dim group As New GroupBox With {.Text = "Note", .Left = 10, .Top = 70, .Width = 280, .Height = 55}
        Dim noteBox As New TextBox With {.Tag = "MANDATORY", .Left = 10, .Top = 20, .Width = 260}
        Dim send As New Button With {.Text = "Send", .Left = 10, .Top = 140}
        group.Controls.Add(noteBox)
        form.Controls.AddRange({nameBox, mailBox, group, send})
        AddHandler send.Click, Sub()
                                   library.SetTextBoxBackColor(form, Color.LightYellow)
                                   If library.IsAllFillUp(form) Then
                                       Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "fields.txt")
                                       library.WriteToTextfile(file, "Name: " & nameBox.Text, False)
                                       library.WriteToTextfile(file, "Note: " & noteBox.Text, True)
                                       library.SendMail(mailBox.Text, "Fields", "The fields are attached.", file, "fields.txt")
                                   End If
                               End Sub
        Application.Run(form)
    End Sub
End Module
