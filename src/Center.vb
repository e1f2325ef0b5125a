Imports System.ComponentModel, _
System.Drawing.Drawing2D

''' <summary>
''' The clock's center point: a shape Radius in size, centered on PivotalPoint and drawn over
''' the hands.
''' </summary>
<DebuggerNonUserCode()>
Public Class Center : Inherits Element

#Region " Events "
	''' <summary>
	''' Raised when Style is Custom and the shape is rebuilt. The handler supplies the path in
	''' CustomPath.
	''' </summary>
	Friend Event CustomElementRequest As EventHandler(Of CustomElementEventArgs)
#End Region

#Region " Attributes "

	''' <summary>
	''' The shape that gets painted, owned and disposed here.
	''' </summary>
	Private _basePath As GraphicsPath
	Private _style As CenterStyle

	Private _disposedValue As Boolean

#End Region

#Region " Properties "

	<DefaultValue(GetType(CenterStyle), "Regular"), NotifyParentProperty(True), _
		Description("Indicates the element's style. If the style is 'Custom', than related 'CustomElementRequest' event should be handled.")> _
	Public Property Style() As CenterStyle
		Get
			Return _style
		End Get
		Set(ByVal value As CenterStyle)
			If Not [Enum].IsDefined(GetType(CenterStyle), value) Then Throw New System.ComponentModel.InvalidEnumArgumentException("style", CInt(value), GetType(CenterStyle))
			If _style <> value Then
				_style = value
				UpdateBasePath()
				OnPropertyChanged(New PropertyChangedEventArgs("Style"))
			End If
		End Set
	End Property

#End Region

#Region " Constructors "

	Public Sub New(ByVal clockRadius As Single, ByVal relativeRadius As Single)
		MyBase.New("CenterPoint", 0, Color.Black, True, relativeRadius, clockRadius, Nothing)
		_style = CenterStyle.Regular
		' The path starts empty. Nothing is drawn until UpdateBasePath runs.
		_basePath = New GraphicsPath
	End Sub

#End Region

#Region " Other "

	Friend Overrides Sub Paint(ByVal e As System.Windows.Forms.PaintEventArgs)
		If Visible Then
			' ElementPainting handlers may set a brush on these args. Without one, Color is
			' used.
			Dim ea As New PaintEventArgs(e)
			OnElementPainting(ea)
			If ea.Brush IsNot Nothing Then
				ea.Graphics.FillPath(ea.Brush, _basePath)
			Else
				Dim brush As New SolidBrush(Color)
				ea.Graphics.FillPath(brush, _basePath)
				brush.Dispose()
			End If
			ea.Dispose()
			OnElementPainted(e)
		End If
	End Sub

	Protected Friend Sub UpdateBasePath()
		_basePath.Reset()
		Dim pivot As PointF = Me.PivotalPoint
		If _style = CenterStyle.Regular Then
			_basePath.AddEllipse(pivot.X - Radius, pivot.Y - Radius, Radius * 2, Radius * 2)
		ElseIf _style = CenterStyle.Star8 OrElse _style = CenterStyle.Octagon Then
			' Octagon has 8 corners on Radius. Star8 puts 8 inner corners at half the radius
			' between its 8 points. Both start at 12 o'clock.
			Dim star As Boolean = (_style = CenterStyle.Star8)
			Dim count As Integer = If(star, 16, 8)
			Dim points(count - 1) As PointF
			For i As Integer = 0 To count - 1
				Dim r As Single = If(star AndAlso i Mod 2 = 1, Radius / 2, Radius)
				points(i) = Clock.GetPoint(pivot, Math.PI / 2 + 2 * Math.PI * i / count, r)
			Next
			_basePath.AddPolygon(points)
		ElseIf _style = CenterStyle.Custom Then
			' Without a handler or a returned path, the path stays empty and nothing is drawn.
			Dim ev As New CustomElementEventArgs
			OnCustomElementRequest(ev)
			If ev.CustomPath IsNot Nothing Then
				_basePath.AddPath(ev.CustomPath, False)
				ev.Dispose()
			End If
		End If
	End Sub

#Region " IDisposable "

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If Not _disposedValue Then
			If disposing Then
				_basePath.Dispose()
			End If
		End If
		_disposedValue = True

		' The base call disposes the tag.
		MyBase.Dispose(disposing)
	End Sub

#End Region

	Protected Overrides Sub OnPropertyChanged(ByVal e As System.ComponentModel.PropertyChangedEventArgs)
		' Both radii change the size, so the shape is rebuilt before listeners are told.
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
