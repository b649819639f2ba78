<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class OverAllSlides
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtNoWorkSlides = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtComplexSlides = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtStandardSlides = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtSimpleSlides = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbClient = New System.Windows.Forms.ComboBox()
        Me.txtNoWork = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtComplex = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtStandard = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSimple = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTotalSlides = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDateToday = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtJobID = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnTransfer = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtNoWorkSlides
        '
        Me.txtNoWorkSlides.Location = New System.Drawing.Point(423, 209)
        Me.txtNoWorkSlides.Name = "txtNoWorkSlides"
        Me.txtNoWorkSlides.Size = New System.Drawing.Size(145, 22)
        Me.txtNoWorkSlides.TabIndex = 48
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(423, 186)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(110, 16)
        Me.Label9.TabIndex = 47
        Me.Label9.Text = "No Work needed"
        '
        'txtComplexSlides
        '
        Me.txtComplexSlides.Location = New System.Drawing.Point(423, 148)
        Me.txtComplexSlides.Name = "txtComplexSlides"
        Me.txtComplexSlides.Size = New System.Drawing.Size(145, 22)
        Me.txtComplexSlides.TabIndex = 46
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(423, 125)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(60, 16)
        Me.Label10.TabIndex = 45
        Me.Label10.Text = "Complex"
        '
        'txtStandardSlides
        '
        Me.txtStandardSlides.Location = New System.Drawing.Point(423, 101)
        Me.txtStandardSlides.Name = "txtStandardSlides"
        Me.txtStandardSlides.Size = New System.Drawing.Size(145, 22)
        Me.txtStandardSlides.TabIndex = 44
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(423, 78)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(62, 16)
        Me.Label11.TabIndex = 43
        Me.Label11.Text = "Standard"
        '
        'txtSimpleSlides
        '
        Me.txtSimpleSlides.Location = New System.Drawing.Point(423, 50)
        Me.txtSimpleSlides.Name = "txtSimpleSlides"
        Me.txtSimpleSlides.Size = New System.Drawing.Size(145, 22)
        Me.txtSimpleSlides.TabIndex = 42
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(423, 27)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(49, 16)
        Me.Label12.TabIndex = 41
        Me.Label12.Text = "Simple"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(21, 167)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 16)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "Client"
        '
        'cmbClient
        '
        Me.cmbClient.FormattingEnabled = True
        Me.cmbClient.Items.AddRange(New Object() {"Northwind Partners", "Cyrarex", "LORVAVEX", "Non-Sub"})
        Me.cmbClient.Location = New System.Drawing.Point(21, 190)
        Me.cmbClient.Name = "cmbClient"
        Me.cmbClient.Size = New System.Drawing.Size(121, 24)
        Me.cmbClient.TabIndex = 39
        '
        'txtNoWork
        '
        Me.txtNoWork.Location = New System.Drawing.Point(220, 209)
        Me.txtNoWork.Name = "txtNoWork"
        Me.txtNoWork.Size = New System.Drawing.Size(145, 22)
        Me.txtNoWork.TabIndex = 38
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(220, 186)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 16)
        Me.Label7.TabIndex = 37
        Me.Label7.Text = "Total No Work"
        '
        'txtComplex
        '
        Me.txtComplex.Location = New System.Drawing.Point(220, 148)
        Me.txtComplex.Name = "txtComplex"
        Me.txtComplex.Size = New System.Drawing.Size(145, 22)
        Me.txtComplex.TabIndex = 36
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(220, 125)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 16)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Total Complex"
        '
        'txtStandard
        '
        Me.txtStandard.Location = New System.Drawing.Point(220, 101)
        Me.txtStandard.Name = "txtStandard"
        Me.txtStandard.Size = New System.Drawing.Size(145, 22)
        Me.txtStandard.TabIndex = 34
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(220, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "Total Standard"
        '
        'txtSimple
        '
        Me.txtSimple.Location = New System.Drawing.Point(220, 50)
        Me.txtSimple.Name = "txtSimple"
        Me.txtSimple.Size = New System.Drawing.Size(145, 22)
        Me.txtSimple.TabIndex = 32
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(220, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 16)
        Me.Label4.TabIndex = 31
        Me.Label4.Text = "Total Simple"
        '
        'txtTotalSlides
        '
        Me.txtTotalSlides.Location = New System.Drawing.Point(220, 263)
        Me.txtTotalSlides.Name = "txtTotalSlides"
        Me.txtTotalSlides.Size = New System.Drawing.Size(145, 22)
        Me.txtTotalSlides.TabIndex = 30
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(220, 240)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 16)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Total Slides"
        '
        'txtDateToday
        '
        Me.txtDateToday.Location = New System.Drawing.Point(21, 119)
        Me.txtDateToday.Name = "txtDateToday"
        Me.txtDateToday.Size = New System.Drawing.Size(145, 22)
        Me.txtDateToday.TabIndex = 28
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 16)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Date Today"
        '
        'txtJobID
        '
        Me.txtJobID.Location = New System.Drawing.Point(21, 60)
        Me.txtJobID.Name = "txtJobID"
        Me.txtJobID.Size = New System.Drawing.Size(145, 22)
        Me.txtJobID.TabIndex = 26
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 16)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Job Number"
        '
        'btnTransfer
        '
        Me.btnTransfer.Location = New System.Drawing.Point(426, 263)
        Me.btnTransfer.Name = "btnTransfer"
        Me.btnTransfer.Size = New System.Drawing.Size(152, 26)
        Me.btnTransfer.TabIndex = 49
        Me.btnTransfer.Text = "Transfer to Tracker"
        Me.btnTransfer.UseVisualStyleBackColor = True
        '
        'OverAllSlides
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 309)
        Me.Controls.Add(Me.btnTransfer)
        Me.Controls.Add(Me.txtNoWorkSlides)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtComplexSlides)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtStandardSlides)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtSimpleSlides)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmbClient)
        Me.Controls.Add(Me.txtNoWork)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtComplex)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtStandard)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtSimple)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtTotalSlides)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDateToday)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtJobID)
        Me.Controls.Add(Me.Label1)
        Me.Name = "OverAllSlides"
        Me.Text = "OverAllSlides"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtNoWorkSlides As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtComplexSlides As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents txtStandardSlides As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txtSimpleSlides As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents cmbClient As ComboBox
    Friend WithEvents txtNoWork As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtComplex As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtStandard As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtSimple As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtTotalSlides As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtDateToday As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtJobID As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents btnTransfer As Button
End Class
