Public Class MyLibrary
    ''' <summary>
    ''' Set the designated TextBox Backcolor with given color. Clear (set to white) clr parameter
    ''' </summary>
    ''' <param name="Page">The page name or control name to which the operation apply</param>
    ''' <param name="clr">The color to fill the TextBox BackColor with</param>
    Public Sub SetTextBoxBackColor(ByVal Page As Windows.Forms.Control, ByVal clr As System.Drawing.Color)
        For Each Ctrl As Control In Page.Controls
            If TypeOf Ctrl Is TextBox Or TypeOf Ctrl Is ComboBox Then
                If Ctrl.Tag IsNot Nothing AndAlso Ctrl.Tag.ToString = "MANDATORY" Then Ctrl.BackColor = clr
            ElseIf TypeOf Ctrl Is GroupBox Then
                For Each ctrlC As Control In Ctrl.Controls
                    If TypeOf ctrlC Is TextBox Or TypeOf ctrlC Is ComboBox Then
                        If ctrlC.Tag <> Nothing Then
                            If ctrlC.Tag.ToString = "MANDATORY" Then ctrlC.BackColor = clr
                        End If
                    End If
                Next
            Else
                If Ctrl.Controls.Count > 0 Then
                    ' Other containers are searched recursively only when they are tagged
                    ' MANDATORY themselves.
                    If Ctrl.Tag IsNot Nothing AndAlso Ctrl.Tag.ToString = "MANDATORY" Then Me.SetTextBoxBackColor(Ctrl, clr)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Check if all the text boxes / combo box are filled
    ''' </summary>
    ''' <param name="Page">The page containing the text boxes</param>
    Public Function IsAllFillUp(ByVal Page As Windows.Forms.Control) As Boolean
        For Each Ctrl As Control In Page.Controls
            If TypeOf Ctrl Is TextBox Or TypeOf Ctrl Is ComboBox Then
                ' Top-level fields count as required whatever their Tag. Inside a GroupBox, only
                ' direct children tagged MANDATORY are checked.
                If Ctrl.Text = String.Empty Then
                    MsgBox("Please fill in required field(s)!", vbOKOnly, "RENRIRA")
                    ' Checking stops at the first empty field, so the message is shown only once.
                    Return False
                End If
            ElseIf TypeOf Ctrl Is GroupBox Then
                For Each ctrlC As Control In Ctrl.Controls
                    If TypeOf ctrlC Is TextBox Or TypeOf ctrlC Is ComboBox Then
                        If ctrlC.Tag <> Nothing Then
                            If ctrlC.Text = String.Empty And ctrlC.Tag.ToString = "MANDATORY" Then
                                MsgBox("Please fill in required field(s)!", vbOKOnly, "RENRIRA")
                                Return False
                            End If
                        End If
                    End If
                Next
            End If
        Next
        Return True
    End Function

#Region "MISCELLANEOUS FUNCTIONS"
    ''' <summary>
    ''' Encrypt a string value
    ''' </summary>
    ''' <param name="sourceStr">The string value in plain</param>
    ''' <param name="key">The key to open the encrypted value</param>
    Private Function Encrypt(ByVal sourceStr As String, ByVal key As String) As String
        ' This vector must stay byte-for-byte the same as the one in Decrypt, or existing
        ' encrypted values will not decrypt.
        Dim vector As Byte() = New Byte(7) {18, 52, 86, 120, 144, 171, 205, 239}
        Dim str As String

        Try
            ' DES takes an 8-byte key, so only the first 8 characters of key count, and keys
            ' sharing those characters give the same result. Decrypt derives its key the same way.
            Dim rgbKey As Byte() = System.Text.Encoding.UTF8.GetBytes(Left(key, 8))
            Dim vToEncrypt As Byte() = System.Text.Encoding.UTF8.GetBytes(sourceStr)

            Dim desProvider As New Security.Cryptography.DESCryptoServiceProvider
            Dim ms As New IO.MemoryStream

            Dim sCS As New Security.Cryptography.CryptoStream(ms, desProvider.CreateEncryptor(rgbKey, vector), Security.Cryptography.CryptoStreamMode.Write)
            sCS.Write(vToEncrypt, 0, vToEncrypt.Length)
            ' FlushFinalBlock writes the padded last block. Without it, ms would hold incomplete
            ' output.
            sCS.FlushFinalBlock()

            ' The result is Base64 text, which is the form Decrypt expects as input.
            str = Convert.ToBase64String(ms.ToArray())

        Catch ex As Exception
            ' On failure Nothing is returned, so callers can tell it from a result.
            str = Nothing
        End Try

        Return str
    End Function

    ''' <summary>
    ''' Decrypt a string value
    ''' </summary>
    ''' <param name="sourceStr">The encrypted string value</param>
    ''' <param name="key">The key to open the string value</param>
    Private Function Decrypt(ByVal sourceStr As String, ByVal key As String) As String
        Dim vector As Byte() = New Byte(7) {18, 52, 86, 120, 144, 171, 205, 239}
        Dim buffer As Byte() = New Byte(sourceStr.Length) {}
        Dim str As String

        Try
            Dim rgbKey As Byte() = System.Text.Encoding.UTF8.GetBytes(Left(key, 8))
            Dim DESProvider As New Security.Cryptography.DESCryptoServiceProvider
            buffer = Convert.FromBase64String(sourceStr)
            Dim ms As New IO.MemoryStream

            Dim sCS As New Security.Cryptography.CryptoStream(ms, DESProvider.CreateDecryptor(rgbKey, vector), Security.Cryptography.CryptoStreamMode.Write)
            sCS.Write(buffer, 0, buffer.Length)
            sCS.FlushFinalBlock()

            str = System.Text.Encoding.UTF8.GetString(ms.ToArray())
        Catch ex As Exception
            str = Nothing
        End Try

        Return str
    End Function
#End Region

#Region "File Handling"
    Public Sub SendMail(ByVal Receiver As String, ByVal Subject As String, ByVal sBody As String, ByVal AttachmentPath As String, ByVal AttachmentName As String)
        Try
            Dim oApp As New Microsoft.Office.Interop.Outlook.Application
            Dim oMsg As Microsoft.Office.Interop.Outlook._MailItem = oApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)

            oMsg.Subject = Subject
            oMsg.Body = sBody
            oMsg.To = Receiver
            Dim Attachments As Microsoft.Office.Interop.Outlook.Attachments = oMsg.Attachments
            ' The third argument is the position of the attachment in the body, here one past the
            ' body text.
            Dim Attachment As Microsoft.Office.Interop.Outlook.Attachment = Attachments.Add(AttachmentPath, , sBody.Length + 1, AttachmentName)
            oMsg.Send()

            oApp = Nothing
            oMsg = Nothing
            Attachment = Nothing
            Attachments = Nothing

            MsgBox("Mail sent successfully!", vbOKOnly, "Success")
        Catch ex As Exception
            ' Any failure, including Outlook not being available, gets this one message, and the
            ' exception is discarded.
            MsgBox("Failed send email!", vbOKOnly, "Error")
        End Try
    End Sub
    ''' <summary>
    ''' Write a simple string to a text file
    ''' </summary>
    ''' <param name="FilePath">The file and path</param>
    ''' <param name="WriteValue">Simple string value</param>
    ''' <param name="AppendFile">Append / Add to existing text</param>
    Public Sub WriteToTextfile(ByVal FilePath As String, ByVal WriteValue As String, ByVal AppendFile As Boolean)
        Dim SW As System.IO.StreamWriter
        Try
            ' Any failure here is ignored. FilePath does not depend on this folder.
            System.IO.Directory.CreateDirectory("C:\WINDOWS\Temp")
        Catch ex As Exception

        End Try
        If AppendFile = False Then
            ' CreateText overwrites an existing file.
            SW = System.IO.File.CreateText(FilePath)
        Else
            SW = System.IO.File.AppendText(FilePath)
        End If
        SW.WriteLine(WriteValue)
        SW.Close()
    End Sub

#End Region

End Class
