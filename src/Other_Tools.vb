Imports System.IO
Imports System.Net.Mail
Imports Amazon.S3
Imports Amazon.S3.Model

Module Other_Tools
    ''' <summary>
    ''' The same address is used as both sender and recipient of the bug mail in SendBug.
    ''' </summary>
    Private Const SupportAddress As String = "info@addin-support.example"

    ' Replaces the selected table with one rectangle per cell, placed at the cell's bounds
    Sub DecomposedTable()
        Dim objApp As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objSel As PowerPoint.Selection = objApp.ActiveWindow.Selection

        ' OrElse stops before HasTable is read when the selection is neither shapes nor text; a
        ' text selection inside a cell still has a ShapeRange, so only the first shape of the
        ' range is checked and used.
        If (objSel.Type <> PowerPoint.PpSelectionType.ppSelectionShapes AndAlso objSel.Type <> PowerPoint.PpSelectionType.ppSelectionText) OrElse Not objSel.ShapeRange(1).HasTable Then
            MsgBox("Please select a table first.", vbExclamation, "Decompose Table")
            Exit Sub
        End If

        Dim tblShape As PowerPoint.Shape = objSel.ShapeRange(1)
        Dim objSlide As PowerPoint.Slide = objApp.ActiveWindow.View.Slide
        Dim tbl As PowerPoint.Table = tblShape.Table

        ' Rows and columns count from 1, and each cell gets its own rectangle, so a 3 by 4 table
        ' adds 12 shapes.
        For r As Integer = 1 To tbl.Rows.Count
            For c As Integer = 1 To tbl.Columns.Count
                Dim cellShape As PowerPoint.Shape = tbl.Cell(r, c).Shape
                Dim newShape As PowerPoint.Shape = objSlide.Shapes.AddShape(Office.MsoAutoShapeType.msoShapeRectangle, cellShape.Left, cellShape.Top, cellShape.Width, cellShape.Height)
                ' Only fill colour, fill visibility and the font name, size, bold and colour of
                ' the whole cell text are carried over; other formatting is not.
                newShape.Fill.ForeColor.RGB = cellShape.Fill.ForeColor.RGB
                newShape.Fill.Visible = cellShape.Fill.Visible
                With cellShape.TextFrame.TextRange
                    newShape.TextFrame.TextRange.Text = .Text
                    newShape.TextFrame.TextRange.Font.Name = .Font.Name
                    newShape.TextFrame.TextRange.Font.Size = .Font.Size
                    newShape.TextFrame.TextRange.Font.Bold = .Font.Bold
                    newShape.TextFrame.TextRange.Font.Color.RGB = .Font.Color.RGB
                End With
            Next
        Next

        ' The table is deleted only after the loops, because every cell's shape is read from it.
        tblShape.Delete()
    End Sub

    ' Downloads the user manual from S3 and opens it, like TextAndDataTools.InstructionAsync
    Async Sub UserManualAsync()
        Dim fileName As String = "Wellelin_User_Manual.pdf"
        ' A fixed name in the temp folder, so each download overwrites the previous file through
        ' FileMode.Create.
        Dim tempFilePath As String = Path.Combine(Path.GetTempPath(), fileName)
        Dim loadingScreen As New CCloading1 With {.LoadingMessage = "Opening..."}
        loadingScreen.Show()

        Try
            Dim config As New AmazonS3Config With {.ServiceURL = GlobalData.endpointUrl, .ForcePathStyle = True}
            ' The Using block closes the file stream before File.Exists and Process.Start, so the
            ' viewer gets the fully written file.
            Using client As New AmazonS3Client(GlobalData.accessKey, GlobalData.secretKey, config),
                  response As GetObjectResponse = Await client.GetObjectAsync(GlobalData.spaceName, "Wellelin_Prod/AddIn_Files/" & fileName),
                  fileStream As New FileStream(tempFilePath, FileMode.Create, FileAccess.Write)
                Await response.ResponseStream.CopyToAsync(fileStream)
            End Using

            If File.Exists(tempFilePath) Then
                ' UseShellExecute opens the PDF with whatever program the system associates with
                ' it.
                Process.Start(New ProcessStartInfo(tempFilePath) With {.UseShellExecute = True})
            Else
                MessageBox.Show("The user manual could not be found after download.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' Download and open failures go only to the debug output; the Finally still closes the
            ' loading screen.
            Debug.WriteLine("Error downloading user manual: " & ex.Message)
        Finally
            ' Invoke runs Close on the thread that owns the loading screen, whatever thread the
            ' code resumed on after Await.
            loadingScreen?.Dispatcher.Invoke(Sub() loadingScreen.Close())
        End Try
    End Sub

    ' A CustomClient licence opens the client's template, every other one the built-in template
    Sub TemplateAsync()
        ' The comparison is with the exact string, so any other group value opens the built-in
        ' template.
        If GlobalData.groupClient = "CustomClient" Then
            Asset_Group.OpenCustomTemplate()
        Else
            Asset_Group.PowerPoint_WV_Template()
        End If
    End Sub

    ' Mails what the user types to support through the SMTP server named in App.config
    Sub SendBug()
        Dim bugText As String = InputBox("Please describe the bug you found:", "Send Bug")
        ' Cancel or an empty answer sends nothing
        If String.IsNullOrWhiteSpace(bugText) Then Exit Sub

        ' The user's text comes first, then a blank line and the account email, licence group and
        ' version on separate lines.
        Dim body As String = bugText & vbCrLf & vbCrLf &
            "E-mail: " & GlobalData.emailAddress & vbCrLf &
            "Licence group: " & GlobalData.groupClient & vbCrLf &
            "Version: " & GlobalData.VersionNow

        Try
            ' A port that CInt cannot convert throws inside the Try and is reported like a send
            ' failure.
            Using mail As New MailMessage(SupportAddress, SupportAddress, "Bug report", body),
                  smtp As New SmtpClient(GlobalData.smtpHost, CInt(GlobalData.smtpPort))
                smtp.Send(mail)
            End Using
            ' Shown only after Send returns without an exception.
            MsgBox("Thank you, your bug report has been sent.", vbInformation, "Send Bug")
        Catch ex As Exception
            MsgBox("The bug report could not be sent: " & ex.Message, vbExclamation, "Send Bug")
        End Try
    End Sub
End Module
