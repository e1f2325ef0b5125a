Imports System.ComponentModel, _
System.Drawing.Drawing2D

''' <summary>
''' A mark on the dial. It stands Radius from PivotalPoint at its Angle (in degrees, 90 is
''' 12 o'clock and 0 is 3 o'clock) and points at the center.
''' </summary>
<DebuggerNonUserCode()>
Public Class Marker : Inherits Element

#Region " Events "
	''' <summary>
	''' Raised when Style is Custom and the shape is rebuilt. The handler supplies the path as
	''' drawn at 12 o'clock in CustomPath, and it is turned to the marker's angle.
	''' </summary>
	Friend Event CustomElementRequest As EventHandler(Of CustomElementEventArgs)
#End Region

#Region " Attributes "

	''' <summary>
	''' The shape turned to Angle, which is what gets painted. Owned and disposed here.
	''' </summary>
	Private _path As GraphicsPath

	''' <summary>
	''' The length as a fraction of the clock radius, e.g. clock radius 100 and 0.06 give 6.
	''' </summary>
	Private ReadOnly _relativeLength As Single
	Private _width As Single
	Private _style As MarkerStyle

	Private _disposedValue As Boolean

#End Region

#Region " Properties "

	<Description("Indicates the width of the pen that draws the element.")> _
	Public Property Width() As Single
		Get
			Return _width
		End Get
		Set(ByVal value As Single)
			If _width <> value Then
				_width = value
				OnPropertyChanged(New PropertyChangedEventArgs("Width"))
			End If
		End Set
	End Property

	<DefaultValue(GetType(MarkerStyle), "Regular"), _
		Description("Indicates the element's style. If the style is 'Custom', than related 'CustomElementRequest' event should be handled.")> _
	Public Property Style() As MarkerStyle
		Get
			Return _style
		End Get
		Set(ByVal value As MarkerStyle)
			If Not [Enum].IsDefined(GetType(MarkerStyle), value) Then Throw New System.ComponentModel.InvalidEnumArgumentException("style", CInt(value), GetType(MarkerStyle))
			If _style <> value Then
				_style = value
				UpdateBasePath()
				OnPropertyChanged(New PropertyChangedEventArgs("Style"))
			End If
		End Set
	End Property

#End Region

#Region " Constructors "

	Public Sub New(ByVal name As String, ByVal clockRadius As Single, ByVal relativeRadius As Single, ByVal angle As Single, _
		ByVal col As Color, ByVal width As Single, ByVal relativeLength As Single, Optional ByVal visible As Boolean = True)

		MyBase.New(name, angle, col, visible, relativeRadius, clockRadius, Nothing)
		_width = width
		_relativeLength = relativeLength
		_style = MarkerStyle.Regular
		' The path starts empty. Nothing is drawn until UpdateBasePath runs.
		_path = New GraphicsPath
	End Sub

#End Region

#Region " Other "

	Friend Overrides Sub Paint(ByVal e As System.Windows.Forms.PaintEventArgs)
		If Visible Then
			' ElementPainting handlers may set a brush on these args. Without one, Color is
			' used.
			Dim ea As New PaintEventArgs(e)
			OnElementPainting(ea)
			' The shape is stroked with a pen Width wide.
			Dim drawPen As Pen
			If ea.Brush IsNot Nothing Then
				drawPen = New Pen(ea.Brush, _width)
			Else
				drawPen = New Pen(Color, _width)
			End If
			ea.Graphics.DrawPath(drawPen, _path)
			drawPen.Dispose()
			ea.Dispose()
			OnElementPainted(e)
		End If
	End Sub

	Protected Friend Sub UpdateBasePath()
		_path.Reset()
		Dim pivot As PointF = Me.PivotalPoint
		Dim length As Single = ClockRadius * _relativeLength
		' The shape is built at 12 o'clock, from Radius above the pivot towards it.
		Dim top As Single = pivot.Y - Radius
		If _style = MarkerStyle.Custom Then
			' Without a handler or a returned path, the path stays empty and nothing is drawn.
			Dim ev As New CustomElementEventArgs
			OnCustomElementRequest(ev)
			If ev.CustomPath IsNot Nothing Then
				_path.AddPath(ev.CustomPath, False)
				ev.Dispose()
			End If
		ElseIf _style = MarkerStyle.Regular Then
			_path.AddLine(pivot.X, top, pivot.X, top + length)
		ElseIf _style = MarkerStyle.Ring Then
			_path.AddEllipse(pivot.X - length / 2, top, length, length)
		ElseIf _style = MarkerStyle.Triangle Then
			_path.AddPolygon(New PointF() {New PointF(pivot.X - length / 2, top), _
				New PointF(pivot.X + length / 2, top), New PointF(pivot.X, top + length)})
		End If

		' Matrix angles turn clockwise on screen, so 90 - Angle turns 12 o'clock to Angle.
		Dim m As New Matrix
		m.RotateAt(90 - Angle, pivot)
		_path.Transform(m)
		m.Dispose()
	End Sub

#Region " IDisposable "

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If Not _disposedValue Then
			If disposing Then
				_path.Dispose()
			End If
		End If
		_disposedValue = True

		' The base call disposes the tag.
		MyBase.Dispose(disposing)
	End Sub

#End Region

	Protected Overrides Sub OnPropertyChanged(ByVal e As System.ComponentModel.PropertyChangedEventArgs)
		' Both radii move or resize the mark, so the shape is rebuilt before listeners are told.
		If e.PropertyName = "RelativeRadius" OrElse e.PropertyName = "ClockRadius" Then
			UpdateBasePath()
		End If
		MyBase.OnPropertyChanged(e)
	End Sub

	Protected Overridable Sub OnCustomElementRequest(ByVal e As CustomElementEventArgs)
		RaiseEvent CustomElementRequest(Me, e)
	End Sub

#End Region

End Class
