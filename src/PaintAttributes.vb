Imports System.ComponentModel

''' <summary>
''' Tells whether a hand is filled with a brush or outlined with a pen of PenWidth. A Hand
''' handles PropertyChanged and reports it as a change of its own.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter)), DebuggerNonUserCode()>
Public Class PaintAttributes

#Region " Events "

	''' <summary>
	''' Friend, so only code inside this assembly can handle it.
	''' </summary>
	Friend Event PropertyChanged As PropertyChangedEventHandler

#End Region

#Region " Attributes "

	Private _paintObject As PaintObject
	''' <summary>
	''' Starts at 1 to match the DefaultValue on PenWidth, and the constructor leaves it at 1.
	''' </summary>
	Private _penWidth As Single = 1

#End Region

#Region " Properties "

	<DefaultValue(GetType(PaintObject), "Brush"), _
		Description("Indicates whether the element is filled with a brush or outlined with a pen.")> _
	Public Property PaintObject() As PaintObject
		Get
			Return _paintObject
		End Get
		Set(ByVal value As PaintObject)
			' The event is raised only when the value actually changes, so setting the same value
			' again raises nothing.
			If _paintObject <> value Then
				_paintObject = value
				OnPropertyChanged(New PropertyChangedEventArgs("PaintObject"))
			End If
		End Set
	End Property

	<DefaultValue(1.0F), Description("Indicates the width of the pen when PaintObject is 'Pen'.")> _
	Public Property PenWidth() As Single
		Get
			Return _penWidth
		End Get
		Set(ByVal value As Single)
			If _penWidth <> value Then
				_penWidth = value
				OnPropertyChanged(New PropertyChangedEventArgs("PenWidth"))
			End If
		End Set
	End Property

#End Region

#Region " Constructors "

	''' <summary>
	''' Only the painting mode is given; the pen width keeps its starting value of 1.
	''' </summary>
	Public Sub New(ByVal paintObject As PaintObject)
		_paintObject = paintObject
	End Sub

#End Region

#Region " Other "

	Public Overrides Function Equals(ByVal obj As Object) As Boolean
		Dim other As PaintAttributes = TryCast(obj, PaintAttributes)
		' Two instances are equal when both fields match. PenWidth is compared exactly as a
		' Single, so 1 and 1.0001 differ.
		Return other IsNot Nothing AndAlso other._paintObject = _paintObject AndAlso other._penWidth = _penWidth
	End Function

	Public Overrides Function GetHashCode() As Integer
		' Equal instances have equal fields and so the same hash, which keeps this consistent with
		' Equals.
		Return _paintObject.GetHashCode() Xor _penWidth.GetHashCode()
	End Function

	''' <summary>
	''' Overridable, so a subclass can act on a change before the event goes out.
	''' </summary>
	Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
		RaiseEvent PropertyChanged(Me, e)
	End Sub

#End Region

End Class
