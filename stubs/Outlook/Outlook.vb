' A stand-in for Outlook, which can't run here: it holds only what RENRIRA's SendMail calls, and
' Send writes each message as a new text file in the folder Outbox under the temporary folder.
Namespace Microsoft.Office.Interop.Outlook
    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Class Application
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Return New _MailItem
        End Function
    End Class

    Public Class _MailItem
        Public Property Subject As String
        Public Property Body As String
        Public Property [To] As String
        Public ReadOnly Property Attachments As New Attachments

        Public Sub Send()
            Dim outbox As String = IO.Path.Combine(IO.Path.GetTempPath(), "Outbox")
            IO.Directory.CreateDirectory(outbox)
            Dim text As New Text.StringBuilder
            text.AppendLine("To: " & [To]).AppendLine("Subject: " & Subject).AppendLine().AppendLine(Body)
            For Each item As Attachment In Attachments.Items
                text.AppendLine().AppendLine("Attachment: " & item.DisplayName).Append(item.Content)
            Next
            IO.File.WriteAllText(IO.Path.Combine(outbox, Guid.NewGuid().ToString() & ".txt"), text.ToString())
        End Sub
    End Class

    Public Class Attachments
        Friend ReadOnly Items As New List(Of Attachment)

        Public Function Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing) As Attachment
            ' The file is read now, so a missing one fails here.
            Dim item As New Attachment With {.DisplayName = CStr(DisplayName), .Content = IO.File.ReadAllText(CStr(Source))}
            Items.Add(item)
            Return item
        End Function
    End Class

    Public Class Attachment
        Public Property DisplayName As String
        Friend Content As String
    End Class
End Namespace
