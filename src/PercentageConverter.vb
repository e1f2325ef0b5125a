Imports System.ComponentModel, System.Globalization

''' <summary>
''' Shows a fraction from 0 to 1 as a percentage, e.g. 0.65 as "65%", and stores a typed
''' percentage as a fraction, e.g. "65%" or "65" as 0.65.
''' </summary>
<DebuggerNonUserCode()>
Public Class PercentageConverter : Inherits TypeConverter

	Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal _
		sourceType As Type) As Boolean

		' Strings are handled here; any other source type is left to the base converter.
		Return (sourceType Is GetType(String)) OrElse MyBase.CanConvertFrom(context, sourceType)
	End Function

	Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal _
		destinationType As Type) As Boolean

		Return (destinationType Is GetType(String))
	End Function

	Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object

		If TypeOf value Is String Then
			' For example, " 65 %" becomes "65 %" after Trim, then "65 " after TrimEnd.
			' NumberStyles.Float still accepts the trailing space.
			Dim text As String = DirectCast(value, String).Trim().TrimEnd("%"c)
			' Dividing by 100 stores 65 as 0.65. Text that is not a number makes Single.Parse
			' throw a FormatException.
			Return Single.Parse(text, NumberStyles.Float, culture) / 100
		End If
		Return MyBase.ConvertFrom(context, culture, value)

	End Function

	Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal _
		destinationType As Type) As Object

		If destinationType Is Nothing Then
			Throw New ArgumentNullException("destinationType")
		End If

		If destinationType Is GetType(String) AndAlso TypeOf value Is Single Then
			' Only a Single is shown as a percentage; for example, 0.65 becomes "65%" in the given
			' culture.
			Return (DirectCast(value, Single) * 100).ToString(culture) & "%"
		End If
		' Any other value or destination type goes to the base converter.
		Return MyBase.ConvertTo(context, culture, value, destinationType)

	End Function

End Class
