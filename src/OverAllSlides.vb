' Counts slide complexity labels in the active PowerPoint presentation and shows them on this
' form, and exports a job's slide descriptions from MySQL into an Excel tracker template. Loading
' the form stamps today's date and runs the count at once. The count reads only the live
' presentation. The export reads only the database rows for the job ID the user types in. The two
' paths share nothing but the form's text boxes, and the export needs the template workbook in the
' resources folder under the local application data path.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports MySql.Data.MySqlClient
Imports MysqlX.XDevAPI.Common
Imports Excel = Microsoft.Office.Interop.Excel


Public Class OverAllSlides

    Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    ''' <summary>
    ''' Template location for the export; the trailing backslash lets a file name be appended
    ''' directly.
    ''' </summary>
    Dim defaultFolder As String = appData & "\Wellelin Inc\WellelinSetup\Resources\"
    Dim connectionString As String = GlobalData.connectionString

    Private Sub OverAllSlides_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtDateToday.Text = DateTime.Now.ToString("MM/dd/yyyy")
        GetAllTotals()


    End Sub
    Public Sub GetAllTotals()
        Dim PPApp As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim ActivePresentation As Presentation = PPApp.ActivePresentation

        Dim totalSimple As Integer = 0
        Dim totalStandard As Integer = 0
        Dim totalComplex As Integer = 0
        Dim totalNoWork As Integer = 0
        Dim totalSlides As Integer = ActivePresentation.Slides.Count

        Dim simpleSlideNumbers As New List(Of Integer)
        Dim standardSlideNumbers As New List(Of Integer)
        Dim complexSlideNumbers As New List(Of Integer)

        ' A shape counts only when its whole text equals one of the four labels, and a slide with
        ' two matching shapes is counted and listed twice. For example, "Simple" on slides 2 and 5
        ' gives a total of 2 and the list "2, 5".
        For Each PPSlide As Slide In ActivePresentation.Slides
            Dim slideNumber As Integer = PPSlide.SlideNumber
            For Each PPShape As Shape In PPSlide.Shapes
                If PPShape.HasTextFrame AndAlso PPShape.TextFrame.HasText Then
                    Dim shapeText As String = PPShape.TextFrame.TextRange.Text

                    Select Case shapeText
                        Case "Simple"
                            totalSimple += 1
                            simpleSlideNumbers.Add(slideNumber)
                        Case "Standard"
                            totalStandard += 1
                            standardSlideNumbers.Add(slideNumber)
                        Case "Complex"
                            totalComplex += 1
                            complexSlideNumbers.Add(slideNumber)
                        ' No Changes slides are counted, but their numbers are not collected.
                        Case "No Changes"
                            totalNoWork += 1
                    End Select
                End If
            Next
        Next


        ' With an empty presentation, the boxes keep whatever they showed before.
        If totalSlides > 0 Then

            txtSimple.Text = totalSimple
            txtStandard.Text = totalStandard
            txtComplex.Text = totalComplex
            txtNoWork.Text = totalNoWork
            txtTotalSlides.Text = totalSlides

            txtSimpleSlides.Text = String.Join(", ", simpleSlideNumbers)
            txtStandardSlides.Text = String.Join(", ", standardSlideNumbers)
            txtComplexSlides.Text = String.Join(", ", complexSlideNumbers)
        End If
    End Sub

    Private Sub btnTransfer_Click(sender As Object, e As EventArgs) Handles btnTransfer.Click
        ImportDataToExcel(txtJobID.Text)
    End Sub

    Private Sub ImportDataToExcel(jobID As String)
        Dim excelFilePath As String = defaultFolder & "Format Tracker.xlsx"

        Using connection As New MySqlConnection(connectionString)
            Try
                connection.Open()

                ' Sorting by Ex_Slides sets the order in which rows are written to the sheet.
                Dim query As String = "SELECT Ex_Slides, Ex_Type FROM WV_INTERNAL_SlideDesc WHERE JobID = @JobID ORDER BY Ex_Slides ASC"

                Using command As New MySqlCommand(query, connection)
                    command.Parameters.AddWithValue("@JobID", jobID)

                    Using reader As MySqlDataReader = command.ExecuteReader()
                        Dim excelApp As New Excel.Application
                        Dim excelWorkbook As Excel.Workbook = excelApp.Workbooks.Open(excelFilePath)
                        Dim excelWorksheet As Excel.Worksheet = excelWorkbook.Worksheets(1)

                        ' The job ID goes in C3 of the first worksheet, and data rows start at row
                        ' 7.
                        excelWorksheet.Cells(3, 3).Value = jobID

                        Dim rowNumber As Integer = 7
                        ' Each row writes the slide to column B and the type to column C, so three
                        ' rows fill B7 through C9.
                        While reader.Read()
                            excelWorksheet.Cells(rowNumber, 2).Value = reader("Ex_Slides")
                            excelWorksheet.Cells(rowNumber, 3).Value = reader("Ex_Type")
                            rowNumber += 1
                        End While
                        ' The filled workbook is shown to the user; it is not saved here.
                        excelApp.Visible = True
                    End Using
                End Using

            Catch ex As Exception
                ' Any failure, from the connection through Excel, ends here as a message box, and
                ' the Using block still closes the connection.
                MessageBox.Show("Error: " & ex.Message)
            End Try
        End Using
    End Sub
End Class
