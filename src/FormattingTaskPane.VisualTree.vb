Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json.Linq
Imports Microsoft.Office.Core
Imports System.Drawing
Imports System.Drawing.Imaging
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Windows.Threading
Imports Microsoft.Office.Core.MsoTriState
Imports System.Security.Policy
Imports System.IO.Compression
Imports System.Text.Json
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon
Imports System.Net.Http
Imports Amazon.Runtime
Imports System.Net.Http.Headers
Imports System.Windows.Threading.DispatcherTimer
Imports System.Windows.Automation.Peers
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.Windows.Markup
Imports System.Windows.Media.Media3D
Imports System.Drawing.Drawing2D

Partial Public Class FormattingTaskPane
    Inherits System.Windows.Controls.UserControl

#Region "CHECKLIST - FUNCTION DEFINITIONS"

    ''' <summary>
    ''' FIND ALL DESCENDANTS OF THE GIVEN TYPE IN THE VISUAL TREE.
    ''' </summary>
    ''' <typeparam name="T">THE TYPE OF DESCENDANTS TO FIND.</typeparam>
    ''' <param name="depObj">THE DEPENDENCYOBJECT TO SEARCH FROM.</param>
    ''' <returns>AN IENUMERABLE OF T.</returns>
    Private Iterator Function FindVisualChildren(Of T As DependencyObject)(ByVal depObj As DependencyObject) As IEnumerable(Of T)
        ' ... TOP OF THE VISUAL TREE ...
        If depObj IsNot Nothing Then
            ' ITERATE THROUGH EACH CHILD OF THE GIVEN DEPENDENCY OBJECT
            For i As Integer = 0 To VisualTreeHelper.GetChildrenCount(depObj) - 1

                ' ... GET THE CHILD ...
                Dim child As DependencyObject = VisualTreeHelper.GetChild(depObj, i)

                ' ... IF THE CHILD IS THE SPECIFIED TYPE RETURN IT ...
                ' ... AND GRADUALLY WORK DOWN THE TREE UNTIL ALL APPLICABLE CHILDREN HAVE BEEN RETURNED ...
                If TypeOf child Is T Then
                    ' ... A MATCHING CHILD IS RETURNED WITHOUT SEARCHING ITS OWN CHILDREN, SO A T
                    ' NESTED INSIDE ANOTHER T IS NEVER RETURNED. ONLY NON-MATCHING BRANCHES ARE
                    ' WALKED FURTHER DOWN ...
                    Yield CType(child, T)
                Else
                    ' ... RECURSIVELY CALL THE FUNCTION THIS TIME USING THE CHILD AS THE DEPENDENCY OBJECT TO SEARCH FROM ...
                    For Each [sub] As T In FindVisualChildren(Of T)(child)
                        ' ... RESULTS ARE PASSED UP THROUGH ONE ITERATOR PER TREE LEVEL AND THE
                        ' TREE IS ONLY READ AS THE CALLER ENUMERATES, SO A NULL START OBJECT OR
                        ' ONE WITH NO VISUAL CHILDREN YET (E.G. BEFORE ITS TEMPLATE IS APPLIED)
                        ' YIELDS NOTHING RATHER THAN FAILING ...
                        Yield [sub]
                    Next
                End If
            Next
        End If
    End Function

#End Region

End Class
