''' <summary>
''' Tests the four MyLibrary methods by building forms in code, with TextBoxes tagged MANDATORY
''' placed directly on the form, inside a GroupBox, or inside tagged and untagged Panels.
''' MessageShownBy wraps each call that may show a message box, closing the box and returning its
''' text so the assertions can check it. SendMail is checked through the text files that the mail
''' item's Send writes to the Outbox folder under the temporary folder. WriteToTextfile is checked
''' by reading the file back line by line.
''' </summary>
Public Class MyLibraryTests
    Private ReadOnly library As New RENRIRA.MyLibrary

    ' Runs action and closes the message box that it shows from a timer started before it, giving
    ' back the box's text, or Nothing when it shows none.
    Private Shared Function MessageShownBy(ByVal action As Action) As String
        Dim message As String = Nothing
        ' A Windows Forms Timer ticks on the UI thread, so it can still fire while the modal box
        ' runs its own message loop and action is blocked inside it.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms
                                       ' Mono's message box keeps its text in this field.
                                       message = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                       box.Close()
                                       ' Closing a form changes Application.OpenForms, so the loop
                                       ' stops at the first form it finds.
                                       Exit For
                                   Next
                               End Sub
        timer.Start()
        action()
        ' Disposing stops the timer, so a late tick cannot close a form shown by a later test.
        timer.Dispose()
        Return message
    End Function

    ''' <summary>
    ''' The New constraint lets any control type be created, tagged, captioned and added to parent
    ''' in one call.
    ''' </summary>
    Private Shared Function Field(Of T As {Control, New})(ByVal parent As Control, ByVal tag As String, ByVal text As String) As T
        Dim ctrl As New T With {.Tag = tag, .Text = text}
        parent.Controls.Add(ctrl)
        Return ctrl
    End Function

    <Fact>
    Public Sub SetTextBoxBackColorColoursTaggedFields()
        Dim form As New Form
        ' The GroupBox is untagged, yet its tagged TextBox is still expected to be coloured; of
        ' the Panels, only the tagged one's child is.
        Dim group As New GroupBox, panel As New Panel With {.Tag = "MANDATORY"}, untaggedPanel As New Panel
        form.Controls.AddRange({group, panel, untaggedPanel})
        Dim top = Field(Of TextBox)(form, "MANDATORY", ""), combo = Field(Of ComboBox)(form, "MANDATORY", "")
        Dim inGroup = Field(Of TextBox)(group, "MANDATORY", ""), untagged = Field(Of TextBox)(group, Nothing, "")
        Dim inPanel = Field(Of TextBox)(panel, "MANDATORY", "")
        Dim untaggedTop = Field(Of TextBox)(form, Nothing, ""), inUntaggedPanel = Field(Of TextBox)(untaggedPanel, "MANDATORY", "")

        library.SetTextBoxBackColor(form, Color.Yellow)

        For Each ctrl As Control In {top, combo, inGroup, inPanel}
            Assert.Equal(Color.Yellow, ctrl.BackColor)
        Next
        ' These controls keep their default SystemColors.Window back colour.
        For Each ctrl As Control In {untagged, untaggedTop, inUntaggedPanel}
            Assert.Equal(SystemColors.Window, ctrl.BackColor)
        Next
    End Sub

    <Fact>
    Public Sub IsAllFillUpStopsAtTheFirstEmptyRequiredField()
        Dim form As New Form, group As New GroupBox
        form.Controls.Add(group)
        Dim top = Field(Of TextBox)(form, Nothing, "filled")
        Dim inGroup = Field(Of TextBox)(group, "MANDATORY", "filled")
        ' This untagged empty box inside the group does not make the first check fail.
        Field(Of TextBox)(group, Nothing, "")
        Dim result As Boolean

        Assert.Null(MessageShownBy(Sub() result = library.IsAllFillUp(form)))
        Assert.True(result)

        ' Blanking the untagged top-level box also fails the check.
        top.Text = ""
        Assert.Equal("Please fill in required field(s)!", MessageShownBy(Sub() result = library.IsAllFillUp(form)))
        Assert.False(result)

        top.Text = "filled"
        inGroup.Text = ""
        Assert.Equal("Please fill in required field(s)!", MessageShownBy(Sub() result = library.IsAllFillUp(form)))
        Assert.False(result)
    End Sub

    <Fact>
    Public Sub SendMailLeavesOneMessageInTheOutboxOrFails()
        Dim outbox As String = Path.Combine(Path.GetTempPath(), "Outbox")
        ' Starting from an empty Outbox lets Single below find only this test's message.
        If Directory.Exists(outbox) Then Directory.Delete(outbox, True)
        Dim attachment As String = Path.GetTempFileName()
        File.WriteAllText(attachment, "attached text")

        Assert.Equal("Mail sent successfully!", MessageShownBy(Sub() library.SendMail("someone@example.org", "Report", "See the file.", attachment, "report.txt")))
        Dim sent As String = File.ReadAllText(Directory.GetFiles(outbox).Single())
        For Each part As String In {"To: someone@example.org", "Subject: Report", "See the file.", "Attachment: report.txt", "attached text"}
            Assert.Contains(part, sent)
        Next

        ' Without the attachment file, adding it throws, so failure is reported and the Outbox
        ' still holds one file.
        File.Delete(attachment)
        Assert.Equal("Failed send email!", MessageShownBy(Sub() library.SendMail("someone@example.org", "Report", "See the file.", attachment, "report.txt")))
        Assert.Single(Directory.GetFiles(outbox))
    End Sub

    <Fact>
    Public Sub WriteToTextfileReplacesOrAppends()
        ' GetTempFileName creates an empty file, so the first write with append False starts it
        ' fresh.
        Dim file As String = Path.GetTempFileName()
        library.WriteToTextfile(file, "first", False)
        library.WriteToTextfile(file, "second", True)
        Assert.Equal({"first", "second"}, IO.File.ReadAllLines(file))
        library.WriteToTextfile(file, "third", False)
        Assert.Equal({"third"}, IO.File.ReadAllLines(file))
        IO.File.Delete(file)
    End Sub
End Class
