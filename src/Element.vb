' Abstract base for the clock's drawable elements, holding the shared geometry and appearance
' state. Each setter validates its value and reports an actual change through the overridable
' OnPropertyChanged, which raises PropertyChanged; subclasses can override it to react before
' listeners hear of the change. Subclasses implement Paint and raise ElementPainting and
' ElementPainted around their drawing, and disposal passes a disposable Tag on to be disposed.
Imports System.ComponentModel, System.ComponentModel.Design

<TypeConverter(GetType(ElementConverter)), DefaultProperty("Color"), DebuggerNonUserCode()>
Public MustInherit Class Element : Implements IDisposable

#Region " Events "

	''' <summary>
	''' Raised only after a setter has really changed a value, so setting the current value raises
	''' nothing. Being Friend, it can be subscribed to only from within this assembly.
	''' </summary>
	Friend Event PropertyChanged As PropertyChangedEventHandler

	''' <summary>
	''' Subclasses raise this through OnElementPainting before drawing, with the project's own
	''' PaintEventArgs so handlers can adjust it. ElementPainted then gets the original Windows
	''' Forms arguments.
	''' </summary>
	Friend Event ElementPainting As EventHandler(Of PaintEventArgs)
	Friend Event ElementPainted As System.Windows.Forms.PaintEventHandler

#End Region

#Region " Attributes "

	Private _name As String
	''' <summary>
	''' Set once by the constructor; Hand passes 0 and overrides Angle instead.
	''' </summary>
	Private ReadOnly _angle As Single

	Private _color As Color
	Private _visible As Boolean
	Private _relativeRadius As Single
	Private _clockRadius As Single
	Private _tag As Object

#End Region

#Region " Properties "

	<Browsable(False)> Public ReadOnly Property Radius() As Single
		Get
			' Absolute radius from relative: a clock radius of 100 and a RelativeRadius of 0.8
			' give 80.
			Return _clockRadius * _relativeRadius
		End Get
	End Property

	<Browsable(False)> Public ReadOnly Property Name() As String
		Get
			Return _name
		End Get
	End Property

	<Browsable(False)> Public ReadOnly Property PivotalPoint() As PointF
		Get
			' The centre of the clock's square, shifted by half a pixel: a clock radius of 100
			' gives (99.5, 99.5). Hand builds and rotates its paths around this point.
			Return New PointF(_clockRadius - 0.5F, _clockRadius - 0.5F)
		End Get
	End Property

	<Browsable(False)> Protected Friend Property ClockRadius() As Single
		Get
			Return _clockRadius
		End Get
		Set(ByVal value As Single)
			' The equality check comes first, so setting the current value neither validates it
			' nor raises PropertyChanged; zero is accepted.
			If _clockRadius <> value Then
				If value < 0 Then Throw New ArgumentOutOfRangeException("clockRadius", value, _
					"The clock's radius must be a positive number.")
				_clockRadius = value
				OnPropertyChanged(New PropertyChangedEventArgs("ClockRadius"))
			End If
		End Set
	End Property

	<Browsable(False)> Public Overridable ReadOnly Property Angle() As Single
		Get
			Return _angle
		End Get
	End Property

	<Category("Layout"), DefaultValue(1.0F), TypeConverter(GetType(PercentageConverter)), _
		Description("Indicates either the element's relative radius (from the center point to the element) or relative prime length (starting from the center to the end of the element) that is directly proportional to the clock's radius.")> _
	Public Property RelativeRadius() As Single
		Get
			Return _relativeRadius
		End Get
		Set(ByVal value As Single)
			' Stored as a fraction from 0 to 1 and shown as a percentage by PercentageConverter;
			' an out-of-range value throws only when it differs from the current one.
			If _relativeRadius <> value Then
				If value < 0 OrElse value > 1 Then Throw New ArgumentOutOfRangeException("relativeRadius", value, _
					"The value should be in the range 0% to 100%.")
				_relativeRadius = value
				OnPropertyChanged(New PropertyChangedEventArgs("RelativeRadius"))
			End If
		End Set
	End Property

	<DefaultValue(True), Category("Appearance"), _
		Description("Indicates whether the element is visible.")> _
	Public Property Visible() As Boolean
		Get
			Return _visible
		End Get
		Set(ByVal value As Boolean)
			If _visible <> value Then
				_visible = value
				OnPropertyChanged(New PropertyChangedEventArgs("Visible"))
			End If
		End Set
	End Property

	<DefaultValue(GetType(Color), "Black"), Category("Appearance"), _
		Description("Indicates the element's color.")> _
	Public Property Color() As Color
		Get
			Return _color
		End Get
		Set(ByVal value As Color)
			If _color <> value Then
				_color = value
				OnPropertyChanged(New PropertyChangedEventArgs("Color"))
			End If
		End Set
	End Property

	<DefaultValue(""), Category("Data"), _
		Description("User-defined data associated with the object."), TypeConverter(GetType(StringConverter))> _
	Public Property Tag() As Object
		Get
			Return _tag
		End Get
		Set(ByVal value As Object)
			' Tag raises no PropertyChanged, and any IDisposable stored here is disposed together
			' with the element.
			_tag = value
		End Set
	End Property

#End Region

#Region " Constructors "

	''' <summary>
	''' Stores the values as given, without the setters' range checks and without raising
	''' PropertyChanged.
	''' </summary>
	Protected Sub New(ByVal name As String, ByVal angle As Single, ByVal col As Color, ByVal visible As Boolean, _
		ByVal relativeRadius As Single, ByVal clockRadius As Single, ByVal tag As Object)
		_name = name
		_angle = angle
		_color = col
		_visible = visible
		_relativeRadius = relativeRadius
		_clockRadius = clockRadius
		_tag = tag
	End Sub

#End Region

#Region " Other "

	Friend MustOverride Sub Paint(ByVal e As System.Windows.Forms.PaintEventArgs)

	Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
		RaiseEvent PropertyChanged(Me, e)
	End Sub

	Protected Overridable Sub OnElementPainting(ByVal e As PaintEventArgs)
		RaiseEvent ElementPainting(Me, e)
	End Sub

	Protected Overridable Sub OnElementPainted(ByVal e As System.Windows.Forms.PaintEventArgs)
		RaiseEvent ElementPainted(Me, e)
	End Sub

#End Region

#Region " IDisposable "
	''' <summary>
	''' Disposes Tag when it implements IDisposable, so the element owns whatever disposable object
	''' it is tagged with; later calls do nothing.
	''' </summary>
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' Dispose tag
				If TypeOf _tag Is IDisposable Then DirectCast(_tag, IDisposable).Dispose()
			End If
		End If
		Me.disposedValue = True
	End Sub

#Region " IDisposable Support "
	' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

	Private disposedValue As Boolean
#End Region

End Class
