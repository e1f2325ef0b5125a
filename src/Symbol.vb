Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

''' <summary>
''' Represents an Analog Clock Control Element (Symbol).
''' </summary>
<DefaultProperty("Text"), TypeConverter(GetType(SymbolConverter)), _
Diagnostics.DebuggerNonUserCode()> _
    Public Class Symbol : Inherits Element
    ' Constants.
    Private ReadOnly _index As Integer

    ''' <summary>
    ''' Indicates the element's Text.
    ''' </summary>
    <Description("Indicates the element's text."), DefaultValue(""), Category("Appearance")> _
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal Value As String)
            If Not String.Equals(_text, Value) Then
                _text = Value
                OnPropertyChanged(New PropertyChangedEventArgs("Text"))
            End If
        End Set
    End Property
    Private _text As String
    ''' <summary>
    ''' Entry n is the label for hour n, with entry 0 holding "12". Both tables are read with
    ''' the element's index, so the index must be 0 to 11 or the lookup throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Shared ReadOnly numerics() As String = _
    {"12", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11"}
    Private Shared ReadOnly classics() As String = _
    {"XII", "I", "II", "III", "IV", "V", "VI", "VII", "VIII", "IX", "X", "XI"}

    ''' <summary>
    ''' Indicates the element's Font.
    ''' </summary>
    <Description("Indicates the element's Font."), _
    DefaultValue(GetType(Font), "Engravers MT, 9.75pt, style=Bold"), _
    Category("Appearance")> _
    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal Value As Font)
            If Value Is Nothing Then Throw New ArgumentNullException("font")
            ' Equals compares font values, not references, so an equal font in a new instance
            ' is ignored and the current one is kept.
            If Not _font.Equals(Value) Then
                If Not _font Is Value Then _font.Dispose()
                ' A clone is stored so this element owns its font and disposes it, while the
                ' caller keeps and disposes its own instance.
                _font = DirectCast(Value.Clone(), Font)
                OnPropertyChanged(New PropertyChangedEventArgs("Font"))
            End If
        End Set
    End Property
    Private _font As Font

    ''' <summary>
    ''' Indicates the element's Offset from the clock's center point (assuming the clock's center at {0, 0}).
    ''' </summary>
    <DefaultValue(GetType(Point), "0,0"), _
    Description("Indicates the element's offset from the clock's center point " + _
    "(assuming the clock's center at {0, 0})."), Category("Layout")> _
    Public Property Offset() As Point
        Get
            Return _offset
        End Get
        Set(ByVal Value As Point)
            If Not _offset.Equals(Value) Then
                _offset = Value
                OnPropertyChanged(New PropertyChangedEventArgs("Offset"))
            End If
        End Set
    End Property
    Private _offset As Point

    ''' <summary>
    ''' Indicates whether the element is printed in vertical position.
    ''' </summary>
    <Category("Appearance"), DefaultValue(True), _
    Description("Indicates whether the element is printed in vertical position.")> _
    Public Property Upright() As Boolean
        Get
            Return _upRight
        End Get
        Set(ByVal Value As Boolean)
            If Not _upRight.Equals(Value) Then
                _upRight = Value
                OnPropertyChanged(New PropertyChangedEventArgs("Upright"))
            End If
        End Set
    End Property
    Private _upRight As Boolean

    ''' <summary>
    ''' Indicates the element's Style.
    ''' </summary>
    ''' <exception cref="Global.System.ComponentModel.InvalidEnumArgumentException">
    ''' Style must be a valid SymbolStyle.
    ''' </exception>
    <DefaultValue(GetType(SymbolStyle), "Numeric"), _
    Category("Appearance"), _
    Description("Indicates the element's style." + _
    " If the style is 'Custom', than the 'CustomSymbolPainting' event should be handled.")> _
    Public Property Style() As SymbolStyle
        Get
            Return _style
        End Get
        Set(ByVal Value As SymbolStyle)
            ' Undefined values such as a cast 3 are rejected before anything changes.
            If Not [Enum].IsDefined(GetType(SymbolStyle), Value) Then
                Throw New InvalidEnumArgumentException("style", _
                CType(Value, Integer), GetType(SymbolStyle))
            End If
            ' Changing the style replaces any custom Text with this index's table entry, or
            ' with an empty string for Custom. Only "Style" is raised, never "Text". Setting
            ' the current style again leaves the text alone.
            If _style <> Value Then
                _style = Value
                If _style = SymbolStyle.Numeric Then
                    _text = numerics(_index)
                ElseIf _style = SymbolStyle.Classic Then
                    _text = classics(_index)
                Else
                    _text = String.Empty
                End If
                OnPropertyChanged(New PropertyChangedEventArgs("Style"))
            End If
        End Set
    End Property
    Private _style As SymbolStyle

    Private _rendering As TextRenderingHint
    <DefaultValue(GetType(TextRenderingHint), "SystemDefault"), _
    Category("Appearance"), Description("Indicates the element's rendering mode.")> _
    Public Property Rendering() As TextRenderingHint
        Get
            Return _rendering
        End Get
        Set(ByVal value As TextRenderingHint)
            If Not [Enum].IsDefined(GetType(TextRenderingHint), value) Then
                Throw New InvalidEnumArgumentException("rendering", _
                CType(value, Integer), GetType(TextRenderingHint))
            End If
            If _rendering <> value Then
                _rendering = value
                OnPropertyChanged(New PropertyChangedEventArgs("Rendering"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Indicates the element's Index.
    ''' </summary>
    <Browsable(False)> _
    Protected Friend ReadOnly Property Index() As Integer
        Get
            Return _index
        End Get
    End Property

    ''' <summary>
    ''' The event is Friend, so only code in this assembly can subscribe.
    ''' </summary>
    Friend Event CustomSymbolPainting As System.Windows.Forms.PaintEventHandler

#Region "Constructors"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="Symbol"/> with the specified arguments.
    ''' </summary>
    ''' <param name="name">String containing the object's name</param>
    ''' <param name="clockRadius">Float containing the parent clock radius</param>
    ''' <param name="relativeRadius">Float containing the object's radius relative to the clock</param>
    ''' <param name="angle">Float containing the object's angle of display (in degrees)</param>
    ''' <param name="index">Integer containing the object's index</param>
    ''' <param name="offset">Point containing the object's location relative to it's pivotal point</param>
    ''' <remarks>
    ''' This instance uses a default values:<br/>
    ''' Text = Numeric,<br/>
    ''' Font = Engravers MT, 9.75pt, Bold,<br/>
    ''' Color = Black.
    ''' </remarks>
    Public Sub New(ByVal name As String, ByVal clockRadius As Single, ByVal relativeRadius As Single, _
    ByVal angle As Single, ByVal index As Integer, ByVal offset As Point)
        ' The index also picks the default text here, so it must be 0 to 11.
        ' Nothing makes the other constructor create the default font itself.
        Me.New(name, angle, numerics(index), Nothing, Color.Black, _
        offset, index, True, True, SymbolStyle.Numeric, clockRadius, relativeRadius, TextRenderingHint.SystemDefault, Nothing)
    End Sub

    ''' <summary>
    ''' The designer serializer looks up this exact 14-parameter signature. Changing the
    ''' parameter types or their order stops the element from being written as a constructor
    ''' call.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal angle As Single, ByVal text As String, ByVal font As Font, ByVal col As Color, _
    ByVal offset As Point, ByVal index As Integer, ByVal visible As Boolean, ByVal upright As Boolean, _
    ByVal style As SymbolStyle, ByVal clockRadius As Single, ByVal relativeRadius As Single, ByVal rendering As TextRenderingHint, ByVal tag As Object)
        MyBase.New(name, angle, col, visible, relativeRadius, clockRadius, tag)
        _text = text
        If Not font Is Nothing Then
            ' Nothing falls back to the default font, so _font is never Nothing after
            ' construction.
            _font = DirectCast(font.Clone(), Font)
        Else
            _font = New Font("Engravers MT", 9.75!, FontStyle.Bold)
        End If
        _offset = offset
        _index = index
        _upRight = upright
        _style = style
        _rendering = rendering
    End Sub
#End Region

#Region "Painting"
    ''' <summary>
    ''' Paints the <see cref="Symbol"/> on the graphics provided by <paramref name="e"/>.
    ''' </summary>
    ''' <param name="e">Paint event arguments.</param>
    ''' <remarks>
    ''' If <see cref="Style"/> is "Custom" than the control's 
    ''' <see cref="CustomSymbolPainting"/> event is raised.
    ''' </remarks>
    Friend Overrides Sub Paint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not Visible Then Exit Sub
        Dim drawingPoint As PointF
        Dim ColorBrush As SolidBrush
        Dim StringSize As SizeF
        ' The caller's hint is saved here and restored after drawing. Other elements that
        ' paint on the same Graphics are not affected.
        Dim rendering As TextRenderingHint = e.Graphics.TextRenderingHint
        e.Graphics.TextRenderingHint = _rendering
        If Style <> SymbolStyle.Custom Then
            ' The painting handlers can supply a brush through newargs. When they leave it as
            ' Nothing, a SolidBrush of Color is created and disposed after the draw.
            Dim newargs As PaintEventArgs = New PaintEventArgs(e)
            OnElementPainting(newargs)
            If Upright Then
                StringSize = newargs.Graphics.MeasureString(_text, _font)
                ' Angle is in degrees and is converted to radians, so 90 becomes about 1.5708.
                ' The measured size is halved so the text is centred on the computed point.
                drawingPoint = Clock.GetPoint(New PointF(PivotalPoint.X + _offset.X, PivotalPoint.Y + _offset.Y), _
                Angle * Math.PI / 180, Radius)
                If newargs.Brush Is Nothing Then
                    ColorBrush = New SolidBrush(Color)
                    newargs.Graphics.DrawString(_text, _font, ColorBrush, drawingPoint.X - _
                    StringSize.Width / 2, drawingPoint.Y - StringSize.Height / 2)
                    ColorBrush.Dispose()
                Else
                    newargs.Graphics.DrawString(_text, _font, newargs.Brush, drawingPoint.X - _
                    StringSize.Width / 2, drawingPoint.Y - StringSize.Height / 2)
                End If
            Else
                Dim transformMatrix As New Matrix
                ' Any transform already on the Graphics is cleared, so the rotation is taken
                ' about the pivot in untransformed coordinates.
                newargs.Graphics.ResetTransform()
                drawingPoint = New PointF(PivotalPoint.X + _offset.X, PivotalPoint.Y + _offset.Y)
                StringSize = newargs.Graphics.MeasureString(_text, _font)
                transformMatrix.Reset()
                ' The text is drawn Radius above the pivot and then rotated by 90 - Angle
                ' around it. With Angle 90 the rotation is 0 and the label sits straight above
                ' the pivot.
                transformMatrix.RotateAt(90 - Angle, drawingPoint)
                newargs.Graphics.Transform = transformMatrix
                If newargs.Brush Is Nothing Then
                    ColorBrush = New SolidBrush(Color)
                    newargs.Graphics.DrawString(_text, _font, ColorBrush, drawingPoint.X - _
                    StringSize.Width / 2, drawingPoint.Y - StringSize.Height / 2 - Radius)
                    ColorBrush.Dispose()
                Else
                    newargs.Graphics.DrawString(_text, _font, newargs.Brush, drawingPoint.X - _
                    StringSize.Width / 2, drawingPoint.Y - StringSize.Height / 2 - Radius)
                End If
                transformMatrix.Dispose()
                ' Drawing ends with the identity transform, not with whatever transform was
                ' set before this method.
                newargs.Graphics.ResetTransform()
            End If
            newargs.Dispose()
        Else
            ' Custom style skips OnElementPainting and the built-in drawing. The handler
            ' receives the original arguments with this element's rendering hint already
            ' applied.
            OnCustomSymbolPainting(e)
        End If
        e.Graphics.TextRenderingHint = rendering
        ' This is raised in both styles with the original arguments, after the hint is
        ' restored.
        OnElementPainted(e)
    End Sub
#End Region

#Region "Dispose"
    Private _disposedValue As Boolean
    ''' <summary>
    ''' Releases all resources used by this instance.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The font is disposed only on the first call made with disposing True. The flag is
        ' set on every call.
        If Not _disposedValue AndAlso disposing Then _font.Dispose()
        _disposedValue = True
        MyBase.Dispose(disposing)
    End Sub
#End Region

#Region "Event Raisers"
    Protected Overridable Sub OnCustomSymbolPainting(ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent CustomSymbolPainting(Me, e)
    End Sub
#End Region
End Class
