''' <summary>
''' Paint data for a single element. A Painting handler may set Brush, and the element is then
''' drawn with that brush instead of its Color. The brush stays the handler's: disposing these
''' args does not dispose it.
''' </summary>
<DebuggerNonUserCode()>
Public Class PaintEventArgs : Inherits System.Windows.Forms.PaintEventArgs

	Private _brush As Brush

	Public Property Brush() As Brush
		Get
			Return _brush
		End Get
		Set(ByVal value As Brush)
			_brush = value
		End Set
	End Property

	''' <summary>
	''' Shares the Graphics and the clip rectangle of the control's paint arguments.
	''' </summary>
	Public Sub New(ByVal e As System.Windows.Forms.PaintEventArgs)
		MyBase.New(e.Graphics, e.ClipRectangle)
	End Sub

End Class
