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
	''' How many pixels of the picture are close to the color.
	''' </summary>
	Protected Shared Function Count(ByVal picture As Bitmap, ByVal col As Color) As Integer
		Dim result As Integer = 0
		For x As Integer = 0 To picture.Width - 1
			For y As Integer = 0 To picture.Height - 1
				Dim p As Color = picture.GetPixel(x, y)
				If Math.Abs(p.R - col.R) + Math.Abs(p.G - col.G) + Math.Abs(p.B - col.B) < 90 Then result += 1
			Next
		Next
		Return result
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		Host.Dispose()
	End Sub

End Class
