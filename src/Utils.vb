Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Forms
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Deployment.Application
Imports System.Text
Imports ImageMagick
Imports System.Globalization
Imports System.Windows.Data
Imports System.Security.Cryptography
Imports System.Windows.Media
Imports Amazon.S3
Imports Amazon.S3.Model

''' <summary>
''' Radio button that carries its own default style key.
''' </summary>
Public Class Btn
    Inherits System.Windows.Controls.RadioButton

    Shared Sub New()

        ' This makes WPF look for a style keyed to Btn instead of reusing the RadioButton
        ' template.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(Btn), New FrameworkPropertyMetadata(GetType(Btn)))

    End Sub
End Class

Public Class SelectionBorderConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Check if the value is not null and is a boolean
        If value IsNot Nothing AndAlso TypeOf value Is Boolean Then
            ' If value is true (selected), return the light blue brush/color.
            ' If false, return a transparent brush for a clean look.
            Return If(CBool(value), New SolidColorBrush(System.Windows.Media.Colors.LightBlue), New SolidColorBrush(System.Windows.Media.Colors.Transparent))
        End If
        ' Null or non-Boolean input yields no brush.
        Return Nothing
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' The highlight binding is one-way only.
        Throw New NotSupportedException()
    End Function
End Class
