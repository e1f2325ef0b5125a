Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design

''' <summary>
''' What a property grid or a form designer reads through TypeDescriptor, and Clock.GetPoint.
''' </summary>
Public Class DesignerTests : Inherits ClockHost

	Private Function ShownAs(ByVal owner As Object, ByVal name As String) As String
		Dim descriptor As PropertyDescriptor = TypeDescriptor.GetProperties(owner)(name)
		Return descriptor.Converter.ConvertToString(descriptor.GetValue(owner))
	End Function

	<Fact>
	Public Sub PropertyGridShowsAndEditsTheElements()
		Dim grid As New PropertyGrid With {.SelectedObject = ShownClock}
		Host.Controls.Add(grid)
		ShownClock.HourHand.Style = HandStyle.Pointed
		ShownClock.Symbols(0).Style = SymbolStyle.Classic

		Assert.Equal("(Pointed)", ShownAs(ShownClock, "HourHand"))
		Assert.Equal("(Regular)", ShownAs(ShownClock, "CenterPoint"))
		Assert.Equal("(12)", ShownAs(ShownClock, "BigMarkers"))
		Assert.Equal("(60)", ShownAs(ShownClock, "SmallMarkers"))
		Assert.Equal("Symbol: {XII}", TypeDescriptor.GetConverter(ShownClock.Symbols(0)).ConvertToString(ShownClock.Symbols(0)))
		Assert.Equal("65%", ShownAs(ShownClock.HourHand, "RelativeRadius"))
		Assert.Equal("20%", ShownAs(ShownClock.HourHand, "TailRelativeRadius"))
		Assert.True(TypeDescriptor.GetConverter(ShownClock.HourHand.PaintAttributes).GetPropertiesSupported())

		Dim radius As PropertyDescriptor = TypeDescriptor.GetProperties(ShownClock.MinuteHand)("RelativeRadius")
		radius.SetValue(ShownClock.MinuteHand, radius.Converter.ConvertFromString("40%"))
		Assert.Equal(0.4F, ShownClock.MinuteHand.RelativeRadius)

		For Each name As String In {"BigMarkers", "SmallMarkers", "Symbols"}
			Assert.IsType(Of ElementArrayEditor)(TypeDescriptor.GetProperties(ShownClock)(name).GetEditor(GetType(UITypeEditor)))
		Next
	End Sub

	<Fact>
	Public Sub DesignerWritesASymbolAsItsConstructor()
		Dim symbol As Symbol = ShownClock.Symbols(2)
		symbol.Style = SymbolStyle.Classic
		Dim descriptor As InstanceDescriptor = DirectCast(TypeDescriptor.GetConverter(symbol).ConvertTo(symbol, GetType(InstanceDescriptor)), InstanceDescriptor)
		Dim copy As Symbol = DirectCast(descriptor.Invoke(), Symbol)

		Assert.True(descriptor.IsComplete)
		Assert.Equal({symbol.Name, symbol.Text, symbol.Angle.ToString(), symbol.Style.ToString()},
			{copy.Name, copy.Text, copy.Angle.ToString(), copy.Style.ToString()})
	End Sub

	<Fact>
	Public Sub PercentageConverterTakesABareNumberAndRefusesText()
		Dim converter As New PercentageConverter()
		Assert.Equal(0.75F, converter.ConvertFromInvariantString(" 75 "))
		Assert.Throws(Of FormatException)(Function() converter.ConvertFromInvariantString("half"))
	End Sub

	<Fact>
	Public Sub GetPointReturnsThePointAtThatAngleAndRadius()
		Dim start As New PointF(100, 100)
		Assert.Equal(New PointF(100, 50), Clock.GetPoint(start, Math.PI / 2, 50))
		Assert.Equal(New PointF(150, 100), Clock.GetPoint(start, 0, 50))
	End Sub

End Class
