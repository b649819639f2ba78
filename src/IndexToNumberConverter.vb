' Passes a bound Integer through unchanged to a WPF binding and gives 1 for anything else;
' converting back throws.
Imports System.Globalization
Imports System.Windows.Data

Public Class IndexToNumberConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Only a boxed Integer passes, so a Long 5 or the string "5" both give 1.
        If value IsNot Nothing AndAlso TypeOf value Is Integer Then
            Return CInt(value)
        End If
        Return 1
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
