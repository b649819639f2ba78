Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

''' <summary>
''' Converts a WPF Tag object to Visibility, essentially just returns a
''' value indicating whether the Tag is not empty.
''' </summary>
Public Class TagToVisibilityConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Any value whose ToString is empty, such as an empty string, counts as no tag.
        ' Collapsed, unlike Hidden, also gives up its layout space.
        If value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value.ToString()) Then
            Return Visibility.Visible
        End If
        Return Visibility.Collapsed
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
