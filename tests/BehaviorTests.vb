Imports System.ComponentModel

''' <summary>
''' Time zone, stop and restart, update speed, and the setters' refusals.
''' </summary>
Public Class BehaviorTests : Inherits ClockHost

	<Fact>
	Public Sub UtcOffsetShiftsValueAndHands()
		Dim raised As Integer = 0
		AddHandler ShownClock.UtcChanged, Sub() raised += 1
		' A negative offset of 5 h 30 min. The clock is stopped right after, so Value stays fixed
		' for the checks.
		ShownClock.UtcOffset = New TimeSpan(-5, -30, 0)
		ShownClock.Running = False

		Dim value As DateTime = ShownClock.Value
		Assert.Equal(1, raised)
		' Value must trail UTC minus 5.5 hours by at most a second, the time between setting the
		' offset and reading it.
		Assert.InRange((DateTime.UtcNow.AddHours(-5.5) - value).TotalSeconds, 0, 1)
		' 30 degrees per hour, with the minutes as the fraction: 3:30 gives 105 degrees.
		Assert.Equal(CSng((value.Hour + value.Minute / 60) * 30), ShownClock.HourHand.Angle, 3)
	End Sub

	<Fact>
	Public Sub RunningAndEnabledStopAndRestartTheTimer()
		Dim raised As Integer = 0
		AddHandler ShownClock.ClockRunningChanged, Sub() raised += 1
		ShownClock.Running = False
		Dim stopped As DateTime = ShownClock.Value
		Pump(300)
		' While stopped, Value does not move across 300 ms of message pumping.
		Assert.Equal(stopped, ShownClock.Value)

		ShownClock.Running = True
		Pump(300)
		Assert.True(ShownClock.Value > stopped)

		' Disabling the control stops the timer and enabling it restarts it, and each raises the
		' running event.
		ShownClock.Enabled = False
		Assert.False(ShownClock.Running)
		ShownClock.Enabled = True
		Assert.True(ShownClock.Running)
		' Two direct changes plus two made through Enabled.
		Assert.Equal(4, raised)
	End Sub

	<Fact>
	Public Sub UpdateFrequencySetsTheTimerInterval()
		Dim raised As Integer = 0
		AddHandler ShownClock.UpdateFrequencyChanged, Sub() raised += 1
		ShownClock.UpdateFrequency = 20
		Assert.Equal(20, ShownClock.UpdateFrequency)
		Assert.Equal(1, raised)
		' 200 is refused, and the accepted value 20 stays in place.
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.UpdateFrequency = 200)
		Assert.Equal(20, ShownClock.UpdateFrequency)
	End Sub

	<Fact>
	Public Sub SettersRefuseValuesOutOfTheirRange()
		' 23:59 in either direction is the farthest accepted offset; a whole day in either
		' direction is refused.
		ShownClock.UtcOffset = New TimeSpan(23, 59, 0)
		ShownClock.UtcOffset = New TimeSpan(-23, -59, 0)
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.UtcOffset = TimeSpan.FromHours(24))
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.UtcOffset = TimeSpan.FromHours(-24))
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.HourHand.Width = 0.5F)
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.HourHand.TailRelativeRadius = 1.5F)
		Assert.Throws(Of ArgumentOutOfRangeException)(Sub() ShownClock.CenterPoint.RelativeRadius = -0.1F)
		Assert.Throws(Of InvalidEnumArgumentException)(Sub() ShownClock.CenterPoint.Style = CType(9, CenterStyle))
		Assert.Throws(Of InvalidEnumArgumentException)(Sub() ShownClock.BigMarkers(0).Style = CType(9, MarkerStyle))
		' The refused values left the last accepted offset in place.
		Assert.Equal(New TimeSpan(-23, -59, 0), ShownClock.UtcOffset)
	End Sub

End Class
