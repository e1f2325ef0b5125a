''' <summary>
''' Checks that a running clock raises TimeChanged one to three times over Pump(1300), then stops it
''' and renders once. Each of 60 small markers, 12 big markers, 12 symbols, 3 hands and the center
''' point must raise its Painted event exactly once with a distinct sender. The hand angles must
''' match Value at 30 degrees per hour plus minute fraction, and 6 degrees per minute or second;
''' 3:30 gives 105.
''' </summary>
Public Class ShowTimeTests : Inherits ClockHost

	<Fact>
	Public Sub ShownClockDrawsItsElementsAndItsHandsFollowValue()
		Dim ticks As Integer = 0
		AddHandler ShownClock.TimeChanged, Sub() ticks += 1
		Pump(1300)
		Assert.InRange(ticks, 1, 3)

		ShownClock.Running = False
		Dim painted As New List(Of Object)
		Dim record As PaintEventHandler = Sub(sender, e) painted.Add(sender)
		AddHandler ShownClock.SmallMarkerPainted, record
		AddHandler ShownClock.BigMarkerPainted, record
		AddHandler ShownClock.SymbolPainted, record
		AddHandler ShownClock.HourHandPainted, record
		AddHandler ShownClock.MinuteHandPainted, record
		AddHandler ShownClock.SecondHandPainted, record
		AddHandler ShownClock.CenterPointPainted, record
		Dim picture As Bitmap = Render()
		Assert.InRange(Count(picture, Color.Black), 200, 40000)
		Assert.Equal(60 + 12 + 12 + 3 + 1, painted.Distinct().Count())
		Assert.Equal(60 + 12 + 12 + 3 + 1, painted.Count)

		Dim value As DateTime = ShownClock.Value
		Assert.InRange((DateTime.UtcNow - value).TotalSeconds, 0, 1)
		Assert.Equal(CSng((value.Hour + value.Minute / 60) * 30), ShownClock.HourHand.Angle, 3)
		Assert.Equal(value.Minute * 6, ShownClock.MinuteHand.Angle)
		Assert.Equal(value.Second * 6, ShownClock.SecondHand.Angle)
	End Sub

End Class
