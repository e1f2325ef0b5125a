''' <summary>
''' Each test gets a 200 x 200 Clock at 0,0 on a shown form, as a program places it. The form is
''' disposed after the test.
''' </summary>
<Collection("Clock")>
Public MustInherit Class ClockHost : Implements IDisposable

	Protected ReadOnly Host As New Form With {.ClientSize = New Size(220, 220)}
	Protected ReadOnly ShownClock As New Clock With {.Size = New Size(200, 200)}

	Protected Sub New()
		Host.Controls.Add(ShownClock)
		Host.Show()
		Application.DoEvents()
	End Sub

	''' <summary>
	''' Runs the message loop for the given time, so that the timer ticks and repaints happen.
	''' </summary>
	Protected Shared Sub Pump(ByVal milliseconds As Integer)
		Dim watch As Stopwatch = Stopwatch.StartNew()
		While watch.ElapsedMilliseconds < milliseconds
			Application.DoEvents()
			Threading.Thread.Sleep(10)
		End While
	End Sub

	''' <summary>
	''' The clock as drawn by its own paint code.
	''' </summary>
	Protected Function Render() As Bitmap
		Dim picture As New Bitmap(200, 200)
		ShownClock.DrawToBitmap(picture, New Rectangle(0, 0, 200, 200))
		Return picture
	End Function

	''' <summary>
	''' Every pixel of the clock as drawn, to tell whether a change altered the drawing.
	''' </summary>
	Protected Function Snapshot() As Integer()
		Using picture As Bitmap = Render()
			Dim pixels As New List(Of Integer)
			For y As Integer = 0 To picture.Height - 1
				For x As Integer = 0 To picture.Width - 1
					pixels.Add(picture.GetPixel(x, y).ToArgb())
				Next
			Next
			Return pixels.ToArray()
		End Using
	End Function

	''' <summary>
	''' Makes each change in turn and asserts that each one alters the drawing.
	''' </summary>
	Protected Sub AssertEachChangesTheDrawing(ByVal ParamArray changes As Action())
		Dim before As Integer() = Snapshot()
		For Each change As Action In changes
			change()
			Dim after As Integer() = Snapshot()
			Assert.NotEqual(before, after)
			before = after
		Next
	End Sub

	''' <summary>
	''' How many pixels of the picture are close to the color.
	''' </summary>
	Protected Shared Function Count(ByVal picture As Bitmap, ByVal col As Color) As Integer
		Dim result As Integer = 0
		For x As Integer = 0 To picture.Width - 1
			For y As Integer = 0 To picture.Height - 1
				If Near(picture.GetPixel(x, y), col) Then result += 1
			Next
		Next
		Return result
	End Function

	Protected Shared Function Near(ByVal pixel As Color, ByVal col As Color) As Boolean
		Return Math.Abs(CInt(pixel.R) - col.R) + Math.Abs(CInt(pixel.G) - col.G) + Math.Abs(CInt(pixel.B) - col.B) < 90
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		Host.Dispose()
	End Sub

End Class
