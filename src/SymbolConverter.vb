' Converts a Symbol into an InstanceDescriptor so that a designer can rebuild it through its
' fourteen-argument constructor, or into a short display string. Any other target type, and any
' value whose exact type is not Symbol, goes to the inherited expandable-object conversion.
Imports System
Imports System.Reflection
Imports System.Drawing
Imports System.Drawing.Text
Imports System.ComponentModel
Imports System.Globalization
Imports System.ComponentModel.Design
Imports System.ComponentModel.Design.Serialization

''' <summary>
''' Provides a type convertor to a Symbol object.
''' </summary>
<Diagnostics.DebuggerNonUserCode()> _
Public Class SymbolConverter : Inherits ExpandableObjectConverter

    Public Overrides Overloads Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        ' Adds InstanceDescriptor to the types the base converter supports.
        If destinationType IsNot GetType(InstanceDescriptor) AndAlso Not MyBase.CanConvertTo(context, destinationType) Then Return False
        Return True
    End Function

    Public Overrides Overloads Function ConvertTo(ByVal context As ITypeDescriptorContext, _
        ByVal culture As CultureInfo, _
        ByVal value As Object, ByVal destinationType As Type) _
        As Object
        If destinationType Is Nothing Then Throw New ArgumentNullException("destinationType")
        ' The check needs the exact type, so subclasses of Symbol and Nothing go to the base
        ' converter.
        If value IsNot Nothing AndAlso value.GetType() Is GetType(Symbol) Then
            Dim c As Symbol = CType(value, Symbol)
            If destinationType Is GetType(InstanceDescriptor) Then
                ' The types must match the full constructor in order. If that signature changes,
                ' this returns Nothing and conversion falls to the base class.
                Dim ctor As ConstructorInfo = GetType(Symbol).GetConstructor(New Type() {GetType(String), _
                GetType(Single), GetType(String), GetType(Font), GetType(Color), _
                GetType(Point), GetType(Integer), GetType(Boolean), GetType(Boolean), _
                GetType(SymbolStyle), GetType(Single), GetType(Single), _
                GetType(TextRenderingHint), GetType(Object)})
                If ctor IsNot Nothing Then
                    ' The arguments follow the constructor's order. True marks the description as
                    ' complete, so no separate property assignments are needed.
                    Return New InstanceDescriptor(ctor, New Object() {c.Name, _
                    c.Angle, c.Text, c.Font, c.Color, c.Offset, c.Index, c.Visible, _
                    c.Upright, c.Style, c.ClockRadius, c.RelativeRadius, c.Rendering, c.Tag}, True)
                End If
            End If
            If destinationType Is GetType(String) Then
                ' A Text of "XII" gives "Symbol: {XII}".
                Return "Symbol: {" + c.Text + "}"
            End If
        End If
        ' Handles other destination types, and the case where no matching constructor was found.
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
