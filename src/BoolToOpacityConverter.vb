' Turns a bound Boolean into an opacity value for WPF bindings; converting back throws.
Imports System.Globalization
Imports System.Windows.Data

Public Class BoolToOpacityConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' CBool turns Nothing into False, giving 0.3, while a value that cannot convert, such as
        ' "abc", throws.
        Return If(CBool(value), 1.0, 0.3)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
