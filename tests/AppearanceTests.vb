Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

''' <summary>
''' Border and frame, hands, center point, markers and numerals, read from the drawn clock.
''' </summary>
Public Class AppearanceTests : Inherits ClockHost

	''' <summary>
	''' With the timer stopped, the second hand stays put, so two renders of an unchanged clock
	''' match pixel for pixel.
	''' </summary>
	Public Sub New()
		ShownClock.Running = False
	End Sub

	<Fact>
	Public Sub BorderStyleClipsToACircleOrDrawsTheFrame()
		' Records the order of change events; the refused enum value below must add none.
		Dim raised As New List(Of String)
		AddHandler ShownClock.FrameColorChanged, Sub() raised.Add("FrameColor")
		AddHandler ShownClock.BorderStyleChanged, Sub() raised.Add("BorderStyle")
		ShownClock.FrameColor = Color.Red

		' Round clips the control to a circle. Corner pixel 3,3 falls outside it and the middle
		' falls inside, and no frame colour is drawn.
		ShownClock.BorderStyle = BorderStyles.Round
		Assert.False(ShownClock.Region.IsVisible(3, 3))
		Assert.True(ShownClock.Region.IsVisible(100, 100))
		Assert.Equal(0, Count(Render(), Color.Red))

		' FixedSingle keeps the square region and draws the frame in FrameColor along the edge, so
		' corners 0,0 and 199,199 are both red.
		ShownClock.BorderStyle = BorderStyles.FixedSingle
		Dim picture As Bitmap = Render()
		Assert.True(ShownClock.Region.IsVisible(3, 3))
		Assert.Equal(Color.Red.ToArgb(), picture.GetPixel(0, 0).ToArgb())
		Assert.Equal(Color.Red.ToArgb(), picture.GetPixel(199, 199).ToArgb())

		' RoundFrame draws the frame as a ring: the corner is not coloured, but a few hundred ring
		' pixels are red.
		ShownClock.BorderStyle = BorderStyles.RoundFrame
		picture = Render()
		Assert.NotEqual(Color.Red.ToArgb(), picture.GetPixel(0, 0).ToArgb())
		Assert.InRange(Count(picture, Color.Red), 400, 900)

		Assert.Throws(Of InvalidEnumArgumentException)(Sub() ShownClock.BorderStyle = CType(7, BorderStyles))
		' FrameColor once, then one BorderStyle event for each of the three accepted styles.
		Assert.Equal({"FrameColor", "BorderStyle", "BorderStyle", "BorderStyle"}, raised)
	End Sub

	<Fact>
	Public Sub EveryHandPropertyChangesTheDrawing()
		' Only the hour hand is left in view, so every change in the drawing comes from it.
		ShownClock.MinuteHand.Visible = False
		ShownClock.SecondHand.Visible = False
		Dim hand As Hand = ShownClock.HourHand
		' The handler also checks that the request comes from the hand itself. The 10 by 60
		' rectangle becomes the hand's shape for the Custom style.
		AddHandler ShownClock.CustomElementRequest, _
			Sub(sender, e)
				Assert.Same(hand, sender)
				e.CustomPath = New GraphicsPath()
				e.CustomPath.AddRectangle(New RectangleF(95, 30, 10, 60))
			End Sub
		' Order matters. PenWidth only shows while the hand is drawn with a pen, so it comes after
		' the switch to Pen. It is also set on the replacement PaintAttributes, so the hand must
		' be listening to the new instance.
		AssertEachChangesTheDrawing(
			Sub() hand.Style = HandStyle.Pointed,
			Sub() hand.Width = 12,
			Sub() hand.TailRelativeRadius = 0.5F,
			Sub() hand.RelativeRadius = 0.4F,
			Sub() hand.Color = Color.Red,
			Sub() hand.SmoothMode = SmoothMode.None,
			Sub() hand.PaintAttributes = New PaintAttributes(PaintObject.Pen),
			Sub() hand.PaintAttributes.PenWidth = 4,
			Sub() hand.PaintAttributes.PaintObject = PaintObject.Brush,
			Sub() hand.Style = HandStyle.Custom,
			Sub() hand.Visible = False)

		hand.Visible = True
		' Back in view, the custom rectangle is filled in red: 10 × 60 = 600 pixels, hence the
		' range 500 to 700.
		Assert.InRange(Count(Render(), Color.Red), 500, 700)
	End Sub

	<Fact>
	Public Sub SweepMotionMovesBetweenWholeUnits()
		ShownClock.SecondHand.Motion = HandMotion.Sweep
		ShownClock.MinuteHand.Motion = HandMotion.Sweep
		Dim value As DateTime
		' Retries until the stop falls between whole seconds, because at a whole second a sweeping
		' hand and a stepping hand stand at the same angle.
		Do
			ShownClock.Running = True
			Pump(150)
			ShownClock.Running = False
			value = ShownClock.Value
		Loop While value.Second = 0 OrElse value.Millisecond = 0

		' Six degrees per second, including the fraction: 12.5 s gives 75 degrees. The minute hand
		' moves 6 degrees per minute, with the seconds as its fraction. Both are checked to 3
		' decimals.
		Assert.Equal(CSng((value.Second + value.Millisecond / 1000) * 6), ShownClock.SecondHand.Angle, 3)
		Assert.Equal(CSng((value.Minute + value.Second / 60) * 6), ShownClock.MinuteHand.Angle, 3)
	End Sub

	<Fact>
	Public Sub EachCenterStyleDrawsItsOwnShapeAtTheCenter()
		ShownClock.HourHand.Visible = False
		ShownClock.MinuteHand.Visible = False
		ShownClock.SecondHand.Visible = False
		Dim center As Center = ShownClock.CenterPoint
		' At 30 percent of the clock radius, the centre is large enough for its pixels to be
		' counted.
		center.RelativeRadius = 0.3F
		center.Color = Color.Blue
		AddHandler ShownClock.CustomElementRequest, _
			Sub(sender, e)
				e.CustomPath = New GraphicsPath()
				e.CustomPath.AddRectangle(New RectangleF(89.5F, 89.5F, 20, 20))
			End Sub
		' Approximate blue pixel counts for each shape, each allowed 15 percent either way. The
		' Custom entry is the 20 by 20 rectangle, which is 400 pixels.
		Dim expected As New Dictionary(Of CenterStyle, Integer) From {
			{CenterStyle.Regular, 2827}, {CenterStyle.Octagon, 2546}, {CenterStyle.Star8, 1378}, {CenterStyle.Custom, 400}}
		For Each style As CenterStyle In expected.Keys
			center.Style = style
			Dim picture As Bitmap = Render()

			Assert.InRange(Count(picture, Color.Blue), expected(style) * 0.85, expected(style) * 1.15)
			' Every shape must cover pixel 99,99; the custom rectangle, spanning 89.5 to 109.5,
			' covers it as well.
			Assert.Equal(Color.Blue.ToArgb(), picture.GetPixel(99, 99).ToArgb())
		Next
	End Sub

	<Fact>
	Public Sub EachMarkerStyleDrawsAtTheMarkersAngle()
		' BigMarkers(3) stands at 0 degrees, 3 o'clock.
		Dim marker As Marker = ShownClock.BigMarkers(3)
		marker.Color = Color.Red
		marker.Width = 2
		AddHandler ShownClock.CustomElementRequest, _
			Sub(sender, e)
				e.CustomPath = New GraphicsPath()
				e.CustomPath.AddRectangle(New RectangleF(97, 2, 5, 8))
			End Sub
		' Colour and width are set before this first snapshot, so later comparisons see only the
		' style changes.
		Dim before As Integer() = Snapshot()
		For Each style As MarkerStyle In {MarkerStyle.Regular, MarkerStyle.Ring, MarkerStyle.Triangle, MarkerStyle.Custom}
			marker.Style = style
			Dim picture As Bitmap = Render()
			' Each style must draw some red, and every red pixel must lie in a box at the right
			' edge, at 3 o'clock. The custom rectangle is given near the top and is turned there
			' just like the built-in shapes.
			Assert.True(Count(picture, Color.Red) > 5)
			For x As Integer = 0 To 199
				For y As Integer = 0 To 199
					If Near(picture.GetPixel(x, y), Color.Red) Then
						Assert.InRange(x, 185, 199)
						Assert.InRange(y, 90, 110)
					End If
				Next
			Next
			Dim after As Integer() = Snapshot()
			' Regular is not compared, because the Marker constructor already sets it and the
			' setter does nothing for an unchanged value.
			If style <> MarkerStyle.Regular Then Assert.NotEqual(before, after)
			before = after
		Next
	End Sub

	<Fact>
	Public Sub NewMarkerArraysReplaceTheOldOnes()
		Dim markers(11) As Marker
		For i As Integer = 0 To 11
			' Angle 90 - i * 30 puts marker 0 at 12 o'clock and marker 3 at 0 degrees, going
			' clockwise.
			markers(i) = New Marker("Marker" & i, ShownClock.Radius, 0.9F, 90 - i * 30, Color.Green, 3, 0.1F)
		Next
		Dim old As Marker = ShownClock.BigMarkers(0)
		' The old marker turns red, so any red pixel after the swap would mean it is still being
		' painted.
		old.Color = Color.Red
		ShownClock.BigMarkers = markers
		Dim painted As New List(Of Object)
		AddHandler ShownClock.BigMarkerPainted, Sub(sender, e) painted.Add(sender)
		Dim picture As Bitmap = Render()

		' Exactly the new markers are painted, in array order.
		Assert.Equal(markers, painted)
		Assert.True(Count(picture, Color.Green) > 100)
		Assert.Equal(0, Count(picture, Color.Red))
		' New Marker(10) {} holds 11 items, one short of 12, and New Marker(58) {} holds 59 where
		' 60 are needed. Neither refused set replaces the array.
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.BigMarkers = New Marker(10) {})
		Assert.Throws(Of ArgumentNullException)(Sub() ShownClock.BigMarkers = Nothing)
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.SmallMarkers = New Marker(58) {})
		Assert.Same(markers, ShownClock.BigMarkers)
	End Sub

	<Fact>
	Public Sub SymbolPropertiesChangeTheNumerals()
		Dim symbol As Symbol = ShownClock.Symbols(3)
		' Each change is compared with the drawing left by the previous one, so each must alter
		' the picture on its own.
		AssertEachChangesTheDrawing(
			Sub() symbol.Style = SymbolStyle.Classic,
			Sub() symbol.Upright = False,
			Sub() symbol.Offset = New Point(5, 5),
			Sub() symbol.Font = New Font(FontFamily.GenericSansSerif, 14))
		' After the switch to Classic, the fourth numeral reads in Roman figures.
		Assert.Equal("III", symbol.Text)
		AssertEachChangesTheDrawing(Sub() symbol.Text = Nothing, Sub() symbol.Text = "3")

		' libgdiplus draws text alike under every hint, so the hint is read while the symbol paints.
		Dim hints As New List(Of TextRenderingHint)
		' Records only this symbol's hint, read while it paints.
		AddHandler ShownClock.SymbolPainting, Sub(sender, e) If sender Is symbol Then hints.Add(e.Graphics.TextRenderingHint)
		symbol.Rendering = TextRenderingHint.AntiAlias
		Render().Dispose()
		Assert.Equal(TextRenderingHint.AntiAlias, Assert.Single(hints))

		Dim custom As New List(Of Object)
		AddHandler ShownClock.CustomSymbolPainting, Sub(sender, e) custom.Add(sender)
		ShownClock.Symbols(6).Style = SymbolStyle.Custom
		Render().Dispose()
		' Only the symbol switched to Custom raises the event, and only once in the render.
		Assert.Same(ShownClock.Symbols(6), Assert.Single(custom))
	End Sub

	<Fact>
	Public Sub NewSymbolArraysReplaceTheOldOnes()
		Dim symbols(11) As Symbol
		For i As Integer = 0 To 11
			symbols(i) = New Symbol("Symbol" & i, ShownClock.Radius, 0.5F, 90 - i * 30, i, Point.Empty)
		Next
		ShownClock.Symbols = symbols
		Dim painted As New List(Of Object)
		AddHandler ShownClock.SymbolPainted, Sub(sender, e) painted.Add(sender)
		Render().Dispose()

		Assert.Equal(symbols, painted)
		' New Symbol(12) {} holds 13 items, one too many, and the earlier array stays in place.
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.Symbols = New Symbol(12) {})
		Assert.Same(symbols, ShownClock.Symbols)
	End Sub

End Class
