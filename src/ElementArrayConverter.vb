' Gives the property grid a short summary for the Marker and Symbol arrays, showing only how many
' items they hold; all other conversions go to the base TypeConverter.
Imports System.ComponentModel, System.Globalization

<DebuggerNonUserCode()>
Public Class ElementArrayConverter : Inherits TypeConverter

	Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal _
		destinationType As Type) As Boolean

		Return (destinationType Is GetType(String))
	End Function

	Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal _
		destinationType As Type) As Object

		If destinationType Is Nothing Then
			Throw New ArgumentNullException("destinationType")
		End If

		If destinationType Is GetType(String) Then
			' Only exact Marker() and Symbol() arrays get the count text, so three markers show as
			' "(3)"; anything else falls through to the base converter.
			If value.GetType() Is GetType(Marker()) Then
				Dim markers As Marker() = CType(value, Marker())
				Return "(" & markers.Length & ")"
			ElseIf value.GetType() Is GetType(Symbol()) Then
				Dim symbols As Symbol() = CType(value, Symbol())
				Return "(" & symbols.Length & ")"
			End If
		End If
		Return MyBase.ConvertTo(context, culture, value, destinationType)

	End Function

End Class
