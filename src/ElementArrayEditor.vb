Imports System.Reflection
Imports System.ComponentModel.Design
Imports System.Windows.Forms

''' <summary>
''' Array editor for Markers/Symbols. Existing items can be edited, but their number is fixed.
''' </summary>
<DebuggerNonUserCode()>
Public Class ElementArrayEditor : Inherits ArrayEditor

	Public Sub New(ByVal arrayType As Type)
		MyBase.New(arrayType)
	End Sub

	' Redesign the collection form
	Protected Overrides Function CreateCollectionForm() As CollectionEditor.CollectionForm
		Dim cform As CollectionEditor.CollectionForm = MyBase.CreateCollectionForm()

		cform.StartPosition = FormStartPosition.CenterParent

		' Remove "Add" and "Remove" buttons to control Markers/Symbols amount
		Dim overArchingTableLayoutPanel As Control = cform.Controls("overArchingTableLayoutPanel")
		If overArchingTableLayoutPanel IsNot Nothing Then
			overArchingTableLayoutPanel.Controls("addRemoveTableLayoutPanel").Enabled = False
		Else
			' Mono's collection form holds its buttons in the fields doAdd and doRemove
			For Each name As String In {"doAdd", "doRemove"}
				Dim field As FieldInfo = cform.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
				DirectCast(field.GetValue(cform), Control).Enabled = False
			Next
		End If

		' Show help text in the property grid
		Dim f As FieldInfo = cform.GetType().GetField("propertyBrowser", BindingFlags.NonPublic Or BindingFlags.Instance)
		If f IsNot Nothing Then
			Dim p As PropertyGrid = DirectCast(f.GetValue(cform), PropertyGrid)
			If p IsNot Nothing Then
				p.HelpVisible = True
			End If
		End If

		Return cform
	End Function

	' Allow to change multiple Markers/Symbols instance at once
	Protected Overrides Function CanSelectMultipleInstances() As Boolean
		Return True
	End Function

End Class
