' Builds and paints a clock hand as a GDI+ path. UpdateBasePath makes the shape point straight up
' from PivotalPoint, either regular, pointed or supplied by a CustomElementRequest handler.
' RotateHand then copies that shape into the shifted path, turned to Angle, and Paint draws that
' copy. Setters that affect the shape, and changes of RelativeRadius or ClockRadius, rebuild the
' base path, while a change of Value only re-rotates it. The paths start empty and stay that way
' until UpdateBasePath first runs.
Imports System.ComponentModel, _
System.Drawing.Drawing2D

<DebuggerNonUserCode()>
Partial Public Class Hand : Inherits Element

#Region " Events "
	''' <summary>
	''' Raised only for the Custom style. A handler sets CustomPath in unrotated coordinates; that
	''' path is copied and then disposed with the event arguments.
	''' </summary>
	Friend Event CustomElementRequest As EventHandler(Of CustomElementEventArgs)
#End Region

#Region " Attributes "

	Private _basePath As GraphicsPath
	''' <summary>
	''' WithEvents ties _paintAttributes_PropertyChanged to whichever object is currently assigned,
	''' so replacing it moves the subscription to the new object.
	''' </summary>
	Private WithEvents _paintAttributes As PaintAttributes

	Private _smoothMode As SmoothMode
	''' <summary>
	''' Degrees of rotation per unit of Value, fixed at construction.
	''' </summary>
	Private ReadOnly _stepAngle As Integer

	Private _tailRelativeRadius As Single
	Private _value As Double
	Private _width As Single
	Private _style As HandStyle

	''' <summary>
	''' The transform and the output path are reused and reset on every rotation rather than created
	''' again.
	''' </summary>
	Private _tMatrix As Matrix
	Private _shiftPath As GraphicsPath

	Private _motion As HandMotion

	Private _disposedValue As Boolean

#End Region

#Region " Properties "

	<Category("Appearance"), Description("Indicates the paint attributes for the element.")> _
	Public Property PaintAttributes() As PaintAttributes
		Get
			Return _paintAttributes
		End Get
		Set(ByVal value As PaintAttributes)
			If Not _paintAttributes.Equals(value) Then
				_paintAttributes = value
				OnPropertyChanged(New PropertyChangedEventArgs("PaintAttributes"))
			End If
		End Set
	End Property

	<Description("Indicates the element's width.")> _
	Public Property Width() As Single
		Get
			Return _width
		End Get
		Set(ByVal value As Single)
			' Validated before the equality check, so any value below 1 throws even when it is
			' unchanged.
			If value < 1 Then Throw New ArgumentOutOfRangeException("width", value, "The value should be " & _
					"in the range 1 to " & Single.MaxValue)
			If _width <> value Then
				_width = value
				UpdateBasePath()
				OnPropertyChanged(New PropertyChangedEventArgs("Width"))
			End If
		End Set
	End Property

	<DefaultValue(GetType(Global.AnalogClock.SmoothMode), "AntiAlias"), _
		Description("Indicates the smoothing mode of the element.")> _
	Public Property SmoothMode() As SmoothMode
		Get
			Return _smoothMode
		End Get
		Set(ByVal value As SmoothMode)
			' Paint casts this enum onto SmoothingMode by numeric value.
			If Not [Enum].IsDefined(GetType(Global.AnalogClock.SmoothMode), value) Then Throw New System.ComponentModel.InvalidEnumArgumentException("smoothMode", CInt(value), GetType(Global.AnalogClock.SmoothMode))
			If _smoothMode <> value Then
				_smoothMode = value
				OnPropertyChanged(New PropertyChangedEventArgs("SmoothMode"))
			End If
		End Set
	End Property

	<DefaultValue(0.2F), Description("Indicates the element's tail relative length that is directly proportional to the element's prime length."), _
	TypeConverter(GetType(PercentageConverter))> _
	Public Property TailRelativeRadius() As Single
		Get
			Return _tailRelativeRadius
		End Get
		Set(ByVal value As Single)
			If value < 0 OrElse value > 1 Then Throw New ArgumentOutOfRangeException("tailRelativeRadius", value, _
					"The value should be in the range 0% to 100%.")
			If _tailRelativeRadius <> value Then
				_tailRelativeRadius = value
				UpdateBasePath()
				OnPropertyChanged(New PropertyChangedEventArgs("TailRelativeRadius"))
			End If
		End Set
	End Property

	<DefaultValue(GetType(HandStyle), "Regular"), NotifyParentProperty(True), _
		Description("Indicates the element's style. If the style is 'Custom', than related 'CustomElementRequest' event should be handled.")> _
	Public Property Style() As HandStyle
		Get
			Return _style
		End Get
		Set(ByVal value As HandStyle)
			If Not [Enum].IsDefined(GetType(HandStyle), value) Then Throw New System.ComponentModel.InvalidEnumArgumentException("style", CInt(value), GetType(HandStyle))
			If _style <> value Then
				_style = value
				UpdateBasePath()
				OnPropertyChanged(New PropertyChangedEventArgs("Style"))
			End If
		End Set
	End Property

	<Description("Indicates the element's value.")> _
	Protected Friend Property Value() As Double
		Get
			Return _value
		End Get
		Set(ByVal value As Double)
			If _value <> value Then
				_value = value
				' Only the rotation changes here, so the base path is kept and only re-rotated.
				RotateHand()
				OnPropertyChanged(New PropertyChangedEventArgs("Value"))
			End If
		End Set
	End Property

	<Description("Indicates the element's move motion. If this property is 'Sweep' than the speed of the element can be controlled through the clock's 'UpdateFrequency' property."), _
		DefaultValue(GetType(HandMotion), "Step")> _
	Public Property Motion() As HandMotion
		Get
			Return _motion
		End Get
		Set(ByVal value As HandMotion)
			If Not [Enum].IsDefined(GetType(HandMotion), value) Then Throw New System.ComponentModel.InvalidEnumArgumentException("motion", CInt(value), GetType(HandMotion))
			If _motion <> value Then
				_motion = value
				OnPropertyChanged(New PropertyChangedEventArgs("Motion"))
			End If
		End Set
	End Property

	<Browsable(False)> _
	Public Overrides ReadOnly Property Angle() As Single
		Get
			' A step angle of 6 and a Value of 15 turn the hand 90 degrees, from twelve o'clock to
			' three.
			Return CSng(_stepAngle * _value)
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property Length() As Single
		Get
			Return PrimeLength + TailLength
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property PrimeLength() As Single
		Get
			Return ClockRadius * RelativeRadius
		End Get
	End Property

	<Browsable(False)> _
	Public ReadOnly Property TailLength() As Single
		Get
			' Computed like Radius: 100 and 0.8 give a PrimeLength of 80, and a TailRelativeRadius
			' of 0.2 then gives a tail of 16 and a Length of 96.
			Return PrimeLength * _tailRelativeRadius
		End Get
	End Property

	<Browsable(False)> Public ReadOnly Property Path() As GraphicsPath
		Get
			Return _shiftPath
		End Get
	End Property

#End Region

#Region " Constructors "

	Public Sub New(ByVal name As String, ByVal clockRadius As Single, ByVal relativePrimeLength As Single, ByVal width As Single, _
		ByVal tailRelativeLength As Single, ByVal stepAngle As Integer)
		Me.New(name, clockRadius, relativePrimeLength, Color.Black, True, New PaintAttributes(PaintObject.Brush), _
			Global.AnalogClock.SmoothMode.AntiAlias, width, tailRelativeLength, stepAngle, HandStyle.Regular, HandMotion.Step, Nothing)
	End Sub

	Public Sub New(ByVal name As String, ByVal clockRadius As Single, ByVal relativeRadius As Single, ByVal col As Color, ByVal visible As Boolean, _
		ByVal paintAttributes As PaintAttributes, ByVal smoothMode As SmoothMode, ByVal width As Single, ByVal tailRelativeRadius As Single, ByVal stepAngle As Integer, ByVal style As HandStyle, ByVal motion As HandMotion, ByVal tag As Object)

		' Angle is passed as 0 because this class derives its angle from Value.
		MyBase.New(name, 0, col, visible, relativeRadius, clockRadius, tag)

		_paintAttributes = paintAttributes
		_smoothMode = smoothMode
		_width = width
		_tailRelativeRadius = tailRelativeRadius
		_stepAngle = stepAngle
		_style = style
		_motion = motion
		_basePath = New GraphicsPath
		_tMatrix = New Matrix
		_shiftPath = New GraphicsPath

	End Sub

#End Region

#Region " Other "

	Friend Overrides Sub Paint(ByVal e As System.Windows.Forms.PaintEventArgs)
		If Visible Then
			' The caller's smoothing mode is saved here and restored after drawing.
			Dim mode As System.Drawing.Drawing2D.SmoothingMode = e.Graphics.SmoothingMode
			e.Graphics.SmoothingMode = CType(_smoothMode, System.Drawing.Drawing2D.SmoothingMode)

			Dim ea As New PaintEventArgs(e)
			' Handlers may set a brush on the event arguments; when none is set, the element's
			' Color is used.
			OnElementPainting(ea)
			' Above width 1 the path is an area, filled or outlined as PaintAttributes says.
			' Otherwise it is drawn with a one-pixel pen of Color, and the regular style has left
			' it as a bare line.
			If _width > 1 Then
				If _paintAttributes.PaintObject = PaintObject.Brush Then
					If ea.Brush IsNot Nothing Then
						ea.Graphics.FillPath(ea.Brush, _shiftPath)
					Else
						Dim brush As New SolidBrush(Color)
						ea.Graphics.FillPath(brush, _shiftPath)
						brush.Dispose()
					End If
				Else
					If ea.Brush IsNot Nothing Then
						Dim drawPen As New Pen(ea.Brush, _paintAttributes.PenWidth)
						ea.Graphics.DrawPath(drawPen, _shiftPath)
						drawPen.Dispose()
					Else
						Dim drawPen As New Pen(Color, _paintAttributes.PenWidth)
						ea.Graphics.DrawPath(drawPen, _shiftPath)
						drawPen.Dispose()
					End If
				End If
			Else
				Dim drawPen As New Pen(Color)
				ea.Graphics.DrawPath(drawPen, _shiftPath)
				drawPen.Dispose()
			End If
			ea.Dispose()

			e.Graphics.SmoothingMode = mode
			OnElementPainted(e)
		End If
	End Sub

	Protected Friend Sub UpdateBasePath()
		If _style = HandStyle.Regular Then
			ToRegular()
		ElseIf _style = HandStyle.Pointed Then
			ToPointed()
		ElseIf _style = HandStyle.Custom Then
			' Resetting first leaves the base path empty when no handler supplies a path, so
			' nothing is drawn.
			_basePath.Reset()
			Dim ev As New CustomElementEventArgs
			OnCustomElementRequest(ev)
			If ev.CustomPath IsNot Nothing Then
				' The supplied path is copied, so disposing the event arguments, which also
				' disposes CustomPath, leaves the copy intact.
				_basePath.AddPath(ev.CustomPath, False)
				ev.Dispose()
			End If
		End If

		' Every rebuild ends with a rotation, so Path shows the new shape at the current Angle.
		RotateHand()
	End Sub

	Private Sub RotateHand()
		_shiftPath.Reset()
		' An empty base path leaves Path empty. Positive angles turn the shape clockwise on screen
		' about PivotalPoint.
		If _basePath.PointCount > 0 Then
			_tMatrix.Reset()
			_tMatrix.RotateAt(Angle, PivotalPoint)
			_shiftPath.AddPath(_basePath, False)
			_shiftPath.Transform(_tMatrix)
		End If
	End Sub

#Region " IDisposable "

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If Not _disposedValue Then
			If disposing Then
				' Frees this class's GDI+ objects before the base class disposes Tag.
				_basePath.Dispose()
				_tMatrix.Dispose()
				_shiftPath.Dispose()
			End If
		End If
		_disposedValue = True

		MyBase.Dispose(disposing)
	End Sub

#End Region

	Private Sub _paintAttributes_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _paintAttributes.PropertyChanged
		OnPropertyChanged(e)
	End Sub

	Protected Overrides Sub OnPropertyChanged(ByVal e As System.ComponentModel.PropertyChangedEventArgs)
		' The base setters report through this overridable method, so a change of either radius
		' arrives here and the shape is rebuilt before listeners hear of it.
		If e.PropertyName = "RelativeRadius" OrElse e.PropertyName = "ClockRadius" Then
			UpdateBasePath()
		End If
		MyBase.OnPropertyChanged(e)
	End Sub

	Protected Overridable Sub OnCustomElementRequest(ByVal e As CustomElementEventArgs)
		RaiseEvent CustomElementRequest(Me, e)
	End Sub

	Private Sub ToRegular()

		_basePath.Reset()

		' A zero width or prime length leaves the base path empty.
		If _width = 0 OrElse PrimeLength = 0 Then Exit Sub

		Dim pivot As PointF = Me.PivotalPoint
		' With a clock radius of 100, a RelativeRadius of 0.8 and a tail of 0.2, the line runs
		' from the tip at (99.5, 19.5) down through the pivot to the tail end at (99.5, 115.5).
		Dim point1 As New PointF(pivot.X, pivot.Y - PrimeLength)
		Dim point2 As New PointF(pivot.X, pivot.Y + TailLength)
		_basePath.AddLine(point1, point2)

		If _width > 1 Then
			Dim p As New Pen(Color.Transparent, _width)
			' Widening with a pen of Width turns the line into an outline Width wide that Paint
			' can fill; at width 1 or less the line stays bare.
			_basePath.Widen(p)
			p.Dispose()
		End If

		_basePath.CloseAllFigures()

	End Sub

	Private Sub ToPointed()

		_basePath.Reset()

		If _width = 0 OrElse PrimeLength = 0 Then Exit Sub

		' With Width 8 and the same radii, the side points sit at x 95.5 and 103.5 on the pivot
		' row; this shape is a closed area at any width.
		Dim pivot As PointF = Me.PivotalPoint
		' A kite, Width wide at the pivot, pointed at the tip (PrimeLength up) and at the tail
		' (TailLength down).
		_basePath.AddPolygon(New PointF() { _
			New PointF(pivot.X, pivot.Y - PrimeLength), _
			New PointF(pivot.X + _width / 2, pivot.Y), _
			New PointF(pivot.X, pivot.Y + TailLength), _
			New PointF(pivot.X - _width / 2, pivot.Y)})

	End Sub

#End Region

End Class
