''' <summary>
''' Paint hooks, element changes and release.
''' </summary>
Public Class EventTests : Inherits ClockHost

	''' <summary>
	''' Each test begins with Running off, so paints, angles and change reports come only from what
	''' the test itself does.
	''' </summary>
	Public Sub New()
		ShownClock.Running = False
	End Sub

	<Fact>
	Public Sub PaintHooksFireInTheDocumentedOrder()
		Dim order As New List(Of String)
		' The handler adds a name only the first time it fires, so the list holds the order of
		' first occurrence; SmallMarkerPainting fires once per marker yet is listed once.
		Dim record As Func(Of String, PaintEventHandler) = Function(name) Sub(sender, e) If Not order.Contains(name) Then order.Add(name)
		AddHandler ShownClock.BackgroundPaint, record("BackgroundPaint")
		' The Painting events are hooked through a forwarding lambda rather than with the delegate
		' from record directly; their arguments carry a settable Brush, as the next test shows.
		AddHandler ShownClock.SmallMarkerPainting, Sub(sender, e) record("SmallMarkerPainting")(sender, e)
		AddHandler ShownClock.SmallMarkersPainted, record("SmallMarkersPainted")
		AddHandler ShownClock.BigMarkersPainted, record("BigMarkersPainted")
		AddHandler ShownClock.SymbolsPainted, record("SymbolsPainted")
		AddHandler ShownClock.HourHandPainting, Sub(sender, e) record("HourHandPainting")(sender, e)
		AddHandler ShownClock.HourHandPainted, record("HourHandPainted")
		AddHandler ShownClock.MinuteHandPainted, record("MinuteHandPainted")
		AddHandler ShownClock.SecondHandPainted, record("SecondHandPainted")
		AddHandler ShownClock.CenterPointPainted, record("CenterPointPainted")
		AddHandler ShownClock.FramePainting, record("FramePainting")
		AddHandler ShownClock.FramePainted, record("FramePainted")
		AddHandler ShownClock.Paint, record("Paint")
		' Only the hook order matters here, so the rendered bitmap is released at once.
		Render().Dispose()

		Assert.Equal({"BackgroundPaint", "SmallMarkerPainting", "SmallMarkersPainted", "BigMarkersPainted", "SymbolsPainted",
			"HourHandPainting", "HourHandPainted", "MinuteHandPainted", "SecondHandPainted", "CenterPointPainted",
			"FramePainting", "FramePainted", "Paint"}, order)
	End Sub

	<Fact>
	Public Sub APaintingHandlersBrushDrawsTheElement()
		ShownClock.HourHand.Style = HandStyle.Pointed
		' Each Painting handler swaps the brush for this one paint, and the counts below show
		' those colours reach the picture.
		AddHandler ShownClock.HourHandPainting, Sub(sender, e) e.Brush = Brushes.Red
		AddHandler ShownClock.CenterPointPainting, Sub(sender, e) e.Brush = Brushes.Blue
		AddHandler ShownClock.BigMarkerPainting, Sub(sender, e) e.Brush = Brushes.Lime
		AddHandler ShownClock.SymbolPainting, Sub(sender, e) e.Brush = Brushes.Magenta
		Dim picture As Bitmap = Render()

		Assert.True(Count(picture, Color.Red) > 20)
		Assert.True(Count(picture, Color.Blue) > 10)
		Assert.True(Count(picture, Color.Lime) > 50)
		Assert.True(Count(picture, Color.Magenta) > 50)
		' The hand's own Color stays Black, so a brush set in a handler does not write back to the
		' element.
		Assert.Equal(Color.Black, ShownClock.HourHand.Color)
	End Sub

	<Fact>
	Public Sub ChangingAnElementRepaintsAndReportsIt()
		Dim reported As New List(Of String)
		AddHandler ShownClock.ElementPropertyChanged, Sub(sender, e) reported.Add(DirectCast(sender, Element).Name & "." & e.PropertyName)
		Dim paints As Integer = 0
		AddHandler ShownClock.Paint, Sub() paints += 1
		' The count is reset after this first pump, so paints from the initial show are not
		' counted against the change.
		Pump(100)
		paints = 0

		ShownClock.HourHand.Width = 8
		Pump(100)
		Assert.True(paints > 0)
		' A single property set yields exactly one report, named as element name, a dot and
		' property name.
		Assert.Equal({"HourHand.Width"}, reported)
	End Sub

	<Fact>
	Public Sub EveryElementReportsTheNameOfTheChangedProperty()
		Dim reported As New List(Of String)
		AddHandler ShownClock.ElementPropertyChanged, Sub(sender, e) reported.Add(DirectCast(sender, Element).Name & "." & e.PropertyName)
		ShownClock.HourHand.SmoothMode = SmoothMode.None
		' A change made through PaintAttributes is reported with MinuteHand as the sender, so
		' nested attribute changes surface under the owning element's name.
		ShownClock.MinuteHand.PaintAttributes.PenWidth = 3
		ShownClock.SecondHand.RelativeRadius = 0.5F
		ShownClock.CenterPoint.Style = CenterStyle.Star8
		ShownClock.BigMarkers(0).Style = MarkerStyle.Ring
		ShownClock.SmallMarkers(0).Width = 2
		ShownClock.Symbols(0).Upright = False
		ShownClock.Symbols(0).Color = Color.Red

		' Index 0 of the markers and symbols carries the name suffix 90, as BigMarker90 and
		' Symbol90 show.
		Assert.Equal({"HourHand.SmoothMode", "MinuteHand.PenWidth", "SecondHand.RelativeRadius", "CenterPoint.Style",
			"BigMarker90.Style", "SmallMarker90.Width", "Symbol90.Upright", "Symbol90.Color"}, reported)
	End Sub

	<Fact>
	Public Sub DisposingTheFormReleasesEveryElement()
		Dim reported As Integer = 0
		AddHandler ShownClock.ElementPropertyChanged, Sub() reported += 1
		Dim marker As Marker = ShownClock.SmallMarkers(0)
		Dim symbol As Symbol = ShownClock.Symbols(0)
		Dim font As Font = symbol.Font

		' Once the host is disposed, element changes raise no ElementPropertyChanged, and the
		' symbol's font is released, so reading Height throws ArgumentException.
		Host.Dispose()
		marker.Color = Color.Red
		symbol.Color = Color.Red
		Assert.Equal(0, reported)
		Assert.Throws(Of ArgumentException)(Function() font.Height)
		' A clock that was never shown can also be created and disposed without an exception.
		Call New Clock().Dispose()
	End Sub

End Class
