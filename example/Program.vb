''' <summary>
''' Hosts a Clock beside a PropertyGrid that edits it, as a form designer would.
''' </summary>
Public Module Program

	<STAThread()>
	Public Sub Main()
		Dim form As New Form With {.Text = "AnalogClock", .ClientSize = New Size(640, 420)}
		Dim clock As New Clock With {.Location = New Point(10, 10), .Size = New Size(300, 300)}
		Dim grid As New PropertyGrid With {.Dock = DockStyle.Right, .Width = 310, .SelectedObject = clock}
		form.Controls.Add(clock)
		form.Controls.Add(grid)
		Application.Run(form)
	End Sub

End Module
