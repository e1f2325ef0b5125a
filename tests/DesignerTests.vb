Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' What a property grid or a form designer reads through TypeDescriptor, and Clock.GetPoint.
''' </summary>
Public Class DesignerTests : Inherits ClockHost

	''' <summary>
	''' Reads a property as a property grid shows it, with the descriptor's converter turning the
	''' value into text.
	''' </summary>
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

		' Element converters show the style in parentheses, and the marker arrays show their
		' lengths, 12 and 60.
		Assert.Equal("(Pointed)", ShownAs(ShownClock, "HourHand"))
		Assert.Equal("(Regular)", ShownAs(ShownClock, "CenterPoint"))
		Assert.Equal("(12)", ShownAs(ShownClock, "BigMarkers"))
		Assert.Equal("(60)", ShownAs(ShownClock, "SmallMarkers"))
		' A Classic symbol at index 0 shows as XII. Converting Nothing gives an empty string
		' rather than an exception.
		Assert.Equal("Symbol: {XII}", TypeDescriptor.GetConverter(ShownClock.Symbols(0)).ConvertToString(ShownClock.Symbols(0)))
		Assert.Equal("", TypeDescriptor.GetConverter(GetType(Symbol)).ConvertToString(Nothing))
		Assert.Equal("", TypeDescriptor.GetConverter(GetType(Hand)).ConvertToString(Nothing))
		' These fractions go through PercentageConverter, so 0.65 shows as 65% and 0.2 as 20%.
		Assert.Equal("65%", ShownAs(ShownClock.HourHand, "RelativeRadius"))
		Assert.Equal("20%", ShownAs(ShownClock.HourHand, "TailRelativeRadius"))
		' PaintAttributes carries ExpandableObjectConverter, so the grid can open PaintObject and
		' PenWidth beneath the hand.
		Assert.True(TypeDescriptor.GetConverter(ShownClock.HourHand.PaintAttributes).GetPropertiesSupported())

		Dim radius As PropertyDescriptor = TypeDescriptor.GetProperties(ShownClock.MinuteHand)("RelativeRadius")
		' Writes through the descriptor and its converter, as a grid edit does: "40%" parses to
		' 0.4.
		radius.SetValue(ShownClock.MinuteHand, radius.Converter.ConvertFromString("40%"))
		Assert.Equal(0.4F, ShownClock.MinuteHand.RelativeRadius)
	End Sub

	<Fact>
	Public Sub ArrayEditorOpensTheArrayWithoutAddOrRemove()
		' The service acts as both the context and the dialog service, with the clock as the
		' instance being edited.
		Dim service As New EditorService With {.Instance = ShownClock}
		For Each name As String In {"BigMarkers", "SmallMarkers", "Symbols"}
			Dim descriptor As PropertyDescriptor = TypeDescriptor.GetProperties(ShownClock)(name)
			Dim items As Object = descriptor.GetValue(ShownClock)
			Dim editor As UITypeEditor = DirectCast(descriptor.GetEditor(GetType(UITypeEditor)), UITypeEditor)
			Assert.IsType(Of ElementArrayEditor)(editor)

			' The dialog is cancelled, so the editor must hand back the same array; the set then
			' replaces the array with itself.
			descriptor.SetValue(ShownClock, editor.EditValue(service, service, items))
			' The dialog lists every element, for example 12 for BigMarkers, and keeps Add and
			' Remove disabled, since the setters refuse any other length.
			Assert.Equal(items.Length & " items, Add False, Remove False", service.Seen)
			Assert.Same(items, descriptor.GetValue(ShownClock))
		Next
	End Sub

	<Fact>
	Public Sub DesignerWritesASymbolAsItsConstructor()
		Dim symbol As Symbol = ShownClock.Symbols(2)
		symbol.Style = SymbolStyle.Classic
		' Asks the symbol's converter for the constructor call that a form designer would write
		' into code.
		Dim descriptor As InstanceDescriptor = DirectCast(TypeDescriptor.GetConverter(symbol).ConvertTo(symbol, GetType(InstanceDescriptor)), InstanceDescriptor)
		Dim copy As Symbol = DirectCast(descriptor.Invoke(), Symbol)

		' IsComplete means the constructor call alone rebuilds the symbol, so the copy must match
		' on name, text, angle and style.
		Assert.True(descriptor.IsComplete)
		Assert.Equal({symbol.Name, symbol.Text, symbol.Angle.ToString(), symbol.Style.ToString()},
			{copy.Name, copy.Text, copy.Angle.ToString(), copy.Style.ToString()})
	End Sub

	<Fact>
	Public Sub PercentageConverterTakesABareNumberAndRefusesText()
		Dim converter As New PercentageConverter()
		' Surrounding spaces are trimmed and a missing percent sign is accepted, so " 75 " gives
		' 0.75.
		Assert.Equal(0.75F, converter.ConvertFromInvariantString(" 75 "))
		' Text that is not a number fails inside Single.Parse.
		Assert.Throws(Of FormatException)(Function() converter.ConvertFromInvariantString("half"))
	End Sub

	<Fact>
	Public Sub GetPointReturnsThePointAtThatAngleAndRadius()
		Dim start As New PointF(100, 100)
		' Angle π/2 points up on screen, so y drops by the radius: 100,100 at radius 50 gives
		' 100,50. Angle 0 points right and gives 150,100.
		Assert.Equal(New PointF(100, 50), Clock.GetPoint(start, Math.PI / 2, 50))
		Assert.Equal(New PointF(150, 100), Clock.GetPoint(start, 0, 50))
	End Sub

	''' <summary>
	''' Hands an editor its context and dialog service, as a property grid does. Its ShowDialog reads
	''' the dialog's items and its Add and Remove buttons, and cancels.
	''' </summary>
	Private Class EditorService : Implements ITypeDescriptorContext, IWindowsFormsEditorService
		Public Property Instance As Object Implements ITypeDescriptorContext.Instance
		Public Seen As String

		Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
			' Records the list's item count, then the enabled state of Add and Remove, in that
			' order; for example, "12 items, Add False, Remove False".
			Seen = dialog.Controls.OfType(Of ListBox)().Single().Items.Count & " items"
			For Each b As Button In dialog.Controls.OfType(Of Button)().Where(Function(c) c.Text = "Add" OrElse c.Text = "Remove").OrderBy(Function(c) c.Text)
				Seen &= ", " & b.Text & " " & b.Enabled
			Next
			' Cancel leaves the edited value untouched, which the test then checks by identity.
			Return DialogResult.Cancel
		End Function

		Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
			' Only the editor service is offered, and this object itself is that service.
			Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
		End Function

		Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
		Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
		''' <summary>
		''' Returning True lets the editor go ahead with a change.
		''' </summary>
		Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
			Return True
		End Function
		Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
		End Sub
		Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
		End Sub
		Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
		End Sub
	End Class

End Class
