' Supplies the property grid's one-line text for Hand and Center elements, using their Style in
' parentheses, while keeping them expandable into their own properties through
' ExpandableObjectConverter.
Imports System.ComponentModel, System.Globalization

<DebuggerNonUserCode()>
Public Class ElementConverter : Inherits ExpandableObjectConverter

	Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal _
		destinationType As Type) As Boolean

		Return (destinationType Is GetType(String))
	End Function

	Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal _
		destinationType As Type) As Object

		If destinationType Is Nothing Then
			Throw New ArgumentNullException("destinationType")
		End If

		If destinationType Is GetType(String) AndAlso value IsNot Nothing Then
			' Exact type match, so subclasses of Hand or Center, and Nothing, get the base text.
			If value.GetType() Is GetType(Hand) Then
				Dim handElement As Hand = DirectCast(value, Hand)
				' A hand whose Style is Pointed shows as "(Pointed)".
				Return "(" + handElement.Style.ToString() + ")"
			ElseIf value.GetType() Is GetType(Center) Then
				Dim centerElement As Center = DirectCast(value, Center)
				Return "(" + centerElement.Style.ToString() + ")"
			End If
		End If
		' Other values keep the ExpandableObjectConverter text and can still be expanded into
		' their properties.
		Return MyBase.ConvertTo(context, culture, value, destinationType)

	End Function

End Class
