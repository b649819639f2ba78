' Provides PowerPoint layout helpers that act on the active window's shape selection. They report
' the selection count, place auto shapes evenly on a circle around a reference shape, and give
' selected shapes a consistent corner curve. Each routine checks the selection first and reports
' problems in message boxes. The curve routine first finds the smallest shorter side in the
' selection on a background task. It then scales the user's value for each shape so that the
' adjustment times that shape's shorter side comes out the same.
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Runtime.InteropServices
Imports System.Threading.Tasks
Imports Microsoft.Office.Core


Module Slide_Layout
    'This is used to find the number of shapes Selected
    Public Sub Shape_Count()
        ' The other routines use the add-in's application instance, but this one creates its own
        ' through interop.
        Dim pptApp As New Microsoft.Office.Interop.PowerPoint.Application()
        Dim selection As Microsoft.Office.Interop.PowerPoint.Selection
        selection = pptApp.ActiveWindow.Selection

        ' Selections that are not shapes, such as text or slides, end silently with no message.
        If selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim count As Integer
            count = selection.ShapeRange.Count

            MsgBox(String.Format("Total Selected Shapes: {0}", count), MsgBoxStyle.Information)
        Else
        End If
    End Sub

#Region "Circular Arrange"
    Public Sub Circular_Arrange()
        Try
            Dim refShape As Shape
            Dim selectedShapes As List(Of Shape) = New List(Of Shape)()
            Dim shape As Shape
            For Each shape In Globals.ThisAddIn.Application.ActiveWindow.Selection.ShapeRange
                ' Only auto shapes are kept, so shapes of other types neither move nor count
                ' toward the minimum of two.
                If shape.[Type] = MsoShapeType.msoAutoShape Then
                    selectedShapes.Add(shape)
                End If
            Next

            If selectedShapes.Count < 2 Then
                MsgBox("Select at least one reference shape and one or more shapes to arrange around it.", MsgBoxStyle.Exclamation)
                Return
            End If

            ' The last qualifying shape in selection order becomes the centre; the earlier ones
            ' are arranged around it.
            refShape = selectedShapes(selectedShapes.Count - 1)
            Dim centerX As Single = refShape.Left + refShape.Width / 2
            Dim centerY As Single = refShape.Top + refShape.Height / 2
            ' The radius is half the average of width and height, so a 200 by 100 reference gives
            ' 75.
            Dim radius As Single = (refShape.Width + refShape.Height) / 4
            ' Slide y grows downward, so at 270 degrees the sine is -1 and the first shape lands
            ' directly above the centre.
            Dim startAngle As Single = 270
            ' With four auto shapes, three are arranged, 120 degrees apart.
            Dim angleIncrement As Single = CSng(360 / (selectedShapes.Count - 1))
            Dim index As Integer = 0
            For Each shape In selectedShapes
                ' The match is by name, so any other shape sharing the reference's name also stays
                ' put.
                If shape.Name <> refShape.Name Then
                    ' Calculate the angle for the current shape
                    Dim angle As Single = startAngle + angleIncrement * index
                    ' Calculate the new x and y coordinates based on the angle and radius
                    Dim x As Single = CSng((centerX + radius * Math.Cos(angle * (Math.PI / 180))))
                    Dim y As Single = CSng((centerY + radius * Math.Sin(angle * (Math.PI / 180))))
                    ' Move the shape to the new coordinates
                    shape.Left = x - shape.Width / 2
                    shape.Top = y - shape.Height / 2
                End If

                ' The index advances for every entry, but the reference is last, so the arranged
                ' shapes get 0 to n-2.
                index += 1
            Next
        Catch ex As Exception
            MsgBox("An error occurred: " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
#End Region

#Region "Left click Thinks Cell Shape"

    ''' <summary>
    ''' Runs on a worker thread, and Single.MaxValue marks that no shape was seen.
    ''' </summary>
    Private Async Function GetSmallestShapeMinDimensionAsync(shapeRange As ShapeRange) As Task(Of Single)
        Return Await Task.Run(Function()
                                  Dim minSize As Single = Single.MaxValue

                                  For Each shape As Shape In shapeRange
                                      Dim shapeMin As Single = Math.Min(shape.Width, shape.Height)

                                      If shapeMin < minSize Then
                                          minSize = shapeMin
                                      End If
                                  Next

                                  ' An empty range returns 0, which the caller treats as failure.
                                  If minSize = Single.MaxValue Then Return 0
                                  Return minSize
                              End Function)
    End Function

    Async Sub Anglecontrol()
        Try
            Dim pptApp As Application = Globals.ThisAddIn.Application

            Dim selection As Selection = pptApp.ActiveWindow.Selection

            If selection.Type = PpSelectionType.ppSelectionShapes AndAlso selection.ShapeRange.Count > 0 Then
                Dim shapes As ShapeRange = selection.ShapeRange

                Dim userInput As String = InputBox("Enter curve value from 0.00 (sharp) to 1 (fully rounded):", "Set Consistent Curve")
                Dim userValue As Single

                ' Text that is not a number, or that falls outside 0 to 1, shows the invalid-input
                ' message.
                If Single.TryParse(userInput, userValue) AndAlso userValue >= 0 AndAlso userValue <= 1 Then
                    ' Find smallest shape size asynchronously
                    Dim smallestDim As Single = Await GetSmallestShapeMinDimensionAsync(shapes)

                    ' Zero also results from any selected shape with zero width or height.
                    If smallestDim = 0 Then
                        MsgBox("Could not determine smallest shape size.", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If

                    ' Loop through selected shapes and apply the scaled value
                    Dim appliedCount As Integer = 0
                    For Each shape As Shape In shapes
                        ' Only the first adjustment is set, and shapes with none are left
                        ' unchanged.
                        If shape.Adjustments.Count > 0 Then
                            Dim shapeMin As Single = Math.Min(shape.Width, shape.Height)
                            ' With smallest side 50 and input 0.4, a shape whose shorter side is
                            ' 100 gets 0.2, since 0.2 times 100 equals 0.4 times 50.
                            Dim scaleFactor As Single = smallestDim / shapeMin

                            ' Apply the final curvature value
                            Dim finalCurveValue As Single = userValue * scaleFactor
                            ' This keeps the written adjustment within 0 to 1 whatever the scale
                            ' factor is.
                            finalCurveValue = Math.Max(0.0F, Math.Min(1.0F, finalCurveValue))
                            shape.Adjustments(1) = finalCurveValue
                            appliedCount += 1
                        End If
                    Next
                Else
                    MsgBox("Invalid input. Please enter a value from 0 to 1.", MsgBoxStyle.Exclamation)
                End If
            End If

        Catch ex As Exception
            ' Any COM failure, such as no open window, ends up here.
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

End Module
