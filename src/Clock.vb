Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Text


<DebuggerDisplay("DateTime = {DateTime}")> _
<DefaultBindingProperty("UtcOffset")> _
<DefaultEvent("TimeChanged")> _
<DebuggerNonUserCode()> _
<Description("Displays analog clock.")> _
<ToolboxBitmap(GetType(Clock), "clock.bmp")> _
<DefaultProperty("Name")> _
Partial Public Class Clock
    Inherits UserControl

    ''' <summary>
    ''' The angle is in radians, counted counter-clockwise from the positive X axis. Y is subtracted
    ''' because screen Y grows downward. Example: start (100, 100), angle π/2 and radius 50 give
    ''' (100, 50), straight above the start.
    ''' </summary>
    Public Shared Function GetPoint(ByVal startPoint As PointF, ByVal angle As Double, ByVal radius As Single) As PointF
        Dim y As Single = CSng(startPoint.Y - Math.Sin(angle) * radius)
        Dim x As Single = CSng(startPoint.X + Math.Cos(angle) * radius)

        Return New PointF(x, y)
    End Function

#Region "Events (23)"

    ''' <summary>
    ''' Occurs when the clock's time changed.
    ''' </summary>
    <Category("Property Changed")> _
    <Description("Occurs when the clock's time changed.")> _
    Public Event TimeChanged As EventHandler
    ''' <summary>
    ''' Occurs when the clock's UTC changed.
    ''' </summary>
    <Category("Property Changed")> _
    <Description("Occurs when the clock's UTC changed.")> _
    Public Event UtcChanged As EventHandler
    ''' <summary>
    ''' Occurs when the clock's update changed.
    ''' </summary>
    <Category("Property Changed")> _
    <Description("Occurs when the clock's update changed.")> _
    Public Event ClockRunningChanged As EventHandler
    ''' <summary>
    ''' Occurs when an element property changed.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when an element property changed.")> _
    Public Event ElementPropertyChanged As PropertyChangedEventHandler
    ' Properties
    ''' <summary>
    ''' Occurs when the clock's frame color changed.
    ''' </summary>
    <Category("Property Changed")> _
    <Description("Occurs when the clock's frame color changed.")> _
    Public Event FrameColorChanged As EventHandler
    ''' <summary>
    ''' Occurs when the clock's border style changed.
    ''' </summary>
    <Category("Property Changed")> _
    <Description("Occurs when the clock's border style changed.")> _
    Public Event BorderStyleChanged As EventHandler
    ''' <summary>
    ''' Occurs when the clock's update frequency changed.
    ''' </summary>
    <Category("Property Changed")> _
    <Description("Occurs when the clock's update frequency changed.")> _
    Public Event UpdateFrequencyChanged As EventHandler
    ' Background    
    ''' <summary>
    ''' Occurs when the clock's background needs repainting.
    ''' </summary>
    <Category("Appearance")> _
    <Description("Occurs when the clock's background needs repainting.")> _
    Public Event BackgroundPaint As PaintEventHandler
    ' Small-Markers
    ''' <summary>
    ''' Occurs when a small-marker object needs repainting.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when a small-marker object needs repainting.")> _
    Public Event SmallMarkerPainting As EventHandler(Of PaintEventArgs)
    ''' <summary>
    ''' Occurs when a small-marker objects had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when a small-marker objects had been painted.")> _
    Public Event SmallMarkerPainted As PaintEventHandler
    ''' <summary>
    ''' Occurs when all small-marker objects had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when all small-marker objects had been painted.")> _
    Public Event SmallMarkersPainted As PaintEventHandler
    ' Big-Markers
    ''' <summary>
    ''' Occurs when a big-marker object needs repainting.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when a big-marker object needs repainting.")> _
    Public Event BigMarkerPainting As EventHandler(Of PaintEventArgs)
    ''' <summary>
    ''' Occurs when a big-marker objects had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when a big-marker objects had been painted.")> _
    Public Event BigMarkerPainted As PaintEventHandler
    ''' <summary>
    ''' Occurs when all big-marker objects had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when all big-marker objects had been painted.")> _
    Public Event BigMarkersPainted As PaintEventHandler
    ' Frame
    ''' <summary>
    ''' Occurs when the clock's frame needs repainting.
    ''' </summary>
    <Category("Appearance")> _
    <Description("Occurs when the clock's frame needs repainting.")> _
    Public Event FramePainting As PaintEventHandler
    ''' <summary>
    ''' Occurs when the clock's frame had been painted.
    ''' </summary>
    <Category("Appearance")> _
    <Description("Occurs when the clock's frame had been painted.")> _
    Public Event FramePainted As PaintEventHandler
    ' Symbols
    ''' <summary>
    ''' Occurs when a symbol object needs repainting.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when a symbol object needs repainting.")> _
    Public Event SymbolPainting As EventHandler(Of PaintEventArgs)
    ''' <summary>
    ''' Occurs when a symbol objects had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when a symbol objects had been painted.")> _
    Public Event SymbolPainted As PaintEventHandler
    ''' <summary>
    ''' Occurs when all symbol objects had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when all symbol objects had been painted.")> _
    Public Event SymbolsPainted As PaintEventHandler
    ''' <summary>
    ''' Occurs when a custom symbol painting is required.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when a custom symbol painting is required.")> _
    Public Event CustomSymbolPainting As PaintEventHandler
    ' Hands
    ''' <summary>
    ''' Occurs when the hour-hand object needs repainting.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when the hour-hand object needs repainting.")> _
    Public Event HourHandPainting As EventHandler(Of PaintEventArgs)
    ''' <summary>
    ''' Occurs when the hour-hand object had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when the hour-hand object had been painted.")> _
    Public Event HourHandPainted As PaintEventHandler
    ''' <summary>
    ''' Occurs when the minute-hand object needs repainting.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when the minute-hand object needs repainting.")> _
    Public Event MinuteHandPainting As EventHandler(Of PaintEventArgs)
    ''' <summary>
    ''' Occurs when the minute-hand object had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when the minute-hand object had been painted.")> _
    Public Event MinuteHandPainted As PaintEventHandler
    ''' <summary>
    ''' Occurs when the second-hand object needs repainting.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when the second-hand object needs repainting.")> _
    Public Event SecondHandPainting As EventHandler(Of PaintEventArgs)
    ''' <summary>
    ''' Occurs when the second-hand object had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when the second-hand object had been painted.")> _
    Public Event SecondHandPainted As PaintEventHandler
    ' CenterPoint
    ''' <summary>
    ''' Occurs when the center-point object needs repainting.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when the center-point object needs repainting.")> _
    Public Event CenterPointPainting As EventHandler(Of PaintEventArgs)
    ''' <summary>
    ''' Occurs when the center-point object had been painted.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when the center-point object had been painted.")> _
    Public Event CenterPointPainted As PaintEventHandler
    ' Custom-Element
    ''' <summary>
    ''' Occurs when a custom element's GraphicsPath object is required.
    ''' </summary>
    <Category("Elements")> _
    <Description("Occurs when a custom element's GraphicsPath object is required.")> _
    Public Event CustomElementRequest As EventHandler(Of CustomElementEventArgs)

#End Region

#Region "Fields (4)"
    ''' <summary>
    ''' BorderStyles is tested bit by bit. Round shapes the region, while RoundFrame and FixedSingle
    ''' each draw an outline.
    ''' </summary>
    Private _borderStyle As BorderStyles
    ''' <summary>
    ''' Indicates the clock's client-area.
    ''' </summary>
    Private _rect As RectangleF
    ''' <summary>
    ''' Holds the clock's current date and time.
    ''' </summary>
    Private _dateTime As DateTime
    ''' <summary>
    ''' Holds the clock's frame color (Default is Black)
    ''' </summary>
    Private _frameColor As Color = Color.Black
    ''' <summary>
    ''' Holds the clock's radius.
    ''' </summary>
    Private _radius As Single
    ''' <summary>
    ''' Holds the clock's Coordinated Universal Time (UTC) offset.
    ''' </summary>
    Private _utcOffset As TimeSpan
    ' Clock Elements
    ''' <summary>
    ''' Holds the clock's hour-hand object (Do not access directly).
    ''' </summary>
    Private WithEvents _hourHand As Hand
    ''' <summary>
    ''' Holds the clock's minute-hand object (Do not access directly).
    ''' </summary>
    Private WithEvents _minuteHand As Hand
    ''' <summary>
    ''' Holds the clock's second-hand object (Do not access directly).
    ''' </summary>
    Private WithEvents _secondHand As Hand
    ''' <summary>
    ''' Holds the clock's center-point object (Do not access directly).
    ''' </summary>
    Private WithEvents _centerPoint As Center
    ''' <summary>
    ''' Holds the clock's big-markers array (Do not access directly).
    ''' </summary>
    Private _bigMarkers As Marker() = New Marker(11) {}
    ''' <summary>
    ''' Holds the clock's small-markers array (Do not access directly).
    ''' </summary>
    Private _smallMarkers As Marker() = New Marker(59) {}
    ''' <summary>
    ''' Holds the clock's symbols (Do not access directly).
    ''' </summary>
    Private _symbols As Symbol() = New Symbol(11) {}
    ''' <summary>
    ''' Indicates whether the clock's symbols are initalized.
    ''' </summary>
    Private _symbolsInitalized As Boolean
    ''' <summary>
    ''' Each flag is set once its array is filled, either by Clock_Load or by the property setter.
    ''' OnResize, Clock_Load and Dispose test these flags.
    ''' </summary>
    Private _bigMarkersInitalized As Boolean
    Private _smallMarkersInitalized As Boolean
#End Region

#Region "Properties (11)"

    ''' <summary>
    ''' Represents clock's hour-hand object.
    ''' </summary>
    <Category("Elements")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("Represents clock's hour-hand object.")> _
    Public ReadOnly Property HourHand() As Hand
        Get
            Return _hourHand
        End Get
    End Property
    ''' <summary>
    ''' Represents clock's minute-hand object.
    ''' </summary>
    <Category("Elements")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("Represents clock's minute-hand object.")> _
    Public ReadOnly Property MinuteHand() As Hand
        Get
            Return _minuteHand
        End Get
    End Property
    ''' <summary>
    ''' Represents clock's second-hand object.
    ''' </summary>
    <Category("Elements")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("Represents clock's second-hand object.")> _
    Public ReadOnly Property SecondHand() As Hand
        Get
            Return _secondHand
        End Get
    End Property
    ''' <summary>
    ''' Represents clock's center-point object.
    ''' </summary>
    <Category("Elements")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("Represents clock's center-point object.")> _
    Public ReadOnly Property CenterPoint() As Center
        Get
            Return _centerPoint
        End Get
    End Property

    ''' <summary>
    ''' Represents an array of clock's big-markers.
    ''' </summary>
    <Category("Elements")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("Represents an array of clock's big-markers.")> _
    <Editor(GetType(ElementArrayEditor), GetType(UITypeEditor))> _
    <TypeConverter(GetType(ElementArrayConverter))> _
    Public Property BigMarkers() As Marker()
        Get
            Return _bigMarkers
        End Get
        Set(ByVal value() As Marker)
            If value Is Nothing Then
                Throw New ArgumentNullException("bigMarkers")
            End If
            ' Exactly 12 are required, one per hour position. Any other length is rejected before
            ' a handler is attached or the field changes.
            If value.Length <> 12 Then
                Throw New ArgumentOutOfRangeException("bigMarkers", value, "The clock must have 12 big-markers!")
            End If
            ' Handlers are attached only to the elements that the current array does not hold, so
            ' assigning the same array or the same markers again does not subscribe twice.
            ' Assigning before Load sets the flag, and Clock_Load then keeps this array.
            If Not _bigMarkersInitalized OrElse _bigMarkers IsNot value Then
                InitalizeBigMarkers(value)
                _bigMarkersInitalized = True
            End If
            _bigMarkers = value
            Me.Invalidate(False)
        End Set
    End Property
    ''' <summary>
    ''' Represents an array of clock's small-markers.
    ''' </summary>
    <Category("Elements")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("Represents an array of clock's small-markers.")> _
    <Editor(GetType(ElementArrayEditor), GetType(UITypeEditor))> _
    <TypeConverter(GetType(ElementArrayConverter))> _
    Public Property SmallMarkers() As Marker()
        Get
            Return _smallMarkers
        End Get
        Set(ByVal value() As Marker)
            If value Is Nothing Then
                Throw New ArgumentNullException("smallMarkers")
            End If
            ' Exactly 60 are required, one per minute position.
            If value.Length <> 60 Then
                Throw New ArgumentOutOfRangeException("smallMarkers", value, "The clock must have 60 small-markers!")
            End If
            ' Same rule as BigMarkers: only new elements get handlers, and an assignment before
            ' Load stops Clock_Load from building the 60 defaults.
            If Not _smallMarkersInitalized OrElse _smallMarkers IsNot value Then
                InitalizeSmallMarkers(value)
                _smallMarkersInitalized = True
            End If
            _smallMarkers = value
            Me.Invalidate(False)
        End Set
    End Property
    ''' <summary>
    ''' Represents an array of clock's symbols.
    ''' </summary>
    <Category("Elements")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    <Description("Represents an array of clock's symbols.")> _
    <Editor(GetType(ElementArrayEditor), GetType(UITypeEditor))> _
    <TypeConverter(GetType(ElementArrayConverter))> _
    Public Property Symbols() As Symbol()
        Get
            Return _symbols
        End Get
        Set(ByVal value() As Symbol)
            If value Is Nothing Then
                Throw New ArgumentNullException("symbols")
            End If
            If value.Length <> 12 Then
                Throw New ArgumentOutOfRangeException("symbols", value, "The clock must have 12 symbols!")
            End If
            ' Same rule as BigMarkers: only new elements get handlers, and an assignment before
            ' Load stops Clock_Load from building the 12 default symbols.
            If Not _symbolsInitalized OrElse _symbols IsNot value Then
                InitalizeSymbols(value)
                _symbolsInitalized = True
            End If
            _symbols = value
            Me.Invalidate(False)
        End Set
    End Property


    ''' <summary>
    ''' Indicates the clock's Coordinated Universal Time (UTC) offset.
    ''' </summary>
    <Category("Behavior")> _
    <Bindable(True)> _
    <DefaultValue(GetType(TimeSpan), "00:00:00")> _
    <RefreshProperties(RefreshProperties.Repaint)> _
    <Description("Indicates the clock's Coordinated Universal Time (UTC) offset.")> _
    Public Property UtcOffset() As TimeSpan
        Get
            Return _utcOffset
        End Get
        Set(ByVal value As TimeSpan)
            ' The offset is bounded to plus or minus 23:59 inclusive. 24:00 and beyond in either
            ' direction is rejected.
            If value < TimeSpan.Parse("-23:59:00") OrElse value > TimeSpan.Parse("23:59:00") Then
                Throw New ArgumentOutOfRangeException("utcOffset", value, "The value must be in the range -23:59:00 to 23:59:00.")
            End If
            If _utcOffset <> value Then
                _utcOffset = value
                ' Value is recomputed before UtcChanged is raised, so handlers read the shifted
                ' time.
                UpdateTime()
                OnUtcChanged(New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Indicates the clock's frame color.
    ''' </summary>
    <Category("Appearance")> _
    <Bindable(True)> _
    <DefaultValue(GetType(Color), "Black")> _
    <Description("Indicates the clock's frame color.")> _
    Public Property FrameColor() As Color
        Get
            Return _frameColor
        End Get
        Set(ByVal value As Color)
            If _frameColor <> value Then
                _frameColor = value
                Me.Invalidate(False)
                OnFrameColorChanged(New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Indicates whether the clock is running.
    ''' </summary>
    <Category("Behavior")> _
    <Bindable(True)> _
    <DefaultValue(True)> _
    <Description("Indicates whether the clock is running.")> _
    Public Property Running() As Boolean
        Get
            ' Running is simply the timer's state. InitializeComponent enables the timer, so a new
            ' clock runs by default.
            Return UpdateTimer.Enabled
        End Get
        Set(ByVal value As Boolean)
            If UpdateTimer.Enabled <> value Then
                UpdateTimer.Enabled = value
                ' Value is refreshed on both start and stop, so it reflects the moment the clock
                ' was started or stopped.
                UpdateTime()
                OnClockRunningChanged(New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Indicates the clock's border style
    ''' </summary>
    <Category("Appearance")> _
    <Bindable(True)> _
    <DefaultValue(GetType(BorderStyles), "None")> _
    <Description("Indicates the clock's border style")> _
    Public Property BorderStyle() As BorderStyles
        Get
            Return _borderStyle
        End Get
        Set(ByVal value As BorderStyles)
            ' IsDefined accepts only named members, so a combination of flags passes only if
            ' BorderStyles gives that combination a name.
            If Not [Enum].IsDefined(GetType(BorderStyles), value) Then
                Throw New InvalidEnumArgumentException("borderStyle", value, GetType(BorderStyles))
            End If
            If _borderStyle <> value Then
                _borderStyle = value
                SetClockRegion()
                ' Refresh invalidates and repaints immediately, so the new region and the new
                ' frame appear together.
                Me.Refresh()
                OnBorderStyleChanged(New EventArgs)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Indicates the clock's update frequency (in milliseconds).
    ''' </summary>
    <Category("Behavior")> _
    <Bindable(True)> _
    <DefaultValue(100)> _
    <Description("Indicates the clock's update frequency (in milliseconds).")> _
    Public Property UpdateFrequency() As Integer
        Get
            ' The timer keeps the Windows Forms default interval of 100 ms until this property is
            ' set.
            Return UpdateTimer.Interval
        End Get
        Set(ByVal value As Integer)
            If value > 100 OrElse value < 1 OrElse Math.IEEERemainder(100, value) <> 0 Then
                Dim b As New StringBuilder
                b.AppendLine("The value should be in the range 1 to 100 and must divide 100 without a remainder.")
                b.AppendLine("Example:")
                b.AppendLine("1")
                b.AppendLine("2")
                b.AppendLine("4")
                b.AppendLine("5")
                b.AppendLine("10")
                b.AppendLine("20")
                b.AppendLine("25")
                b.AppendLine("50")
                b.AppendLine("100")
                Throw New ArgumentOutOfRangeException("updateFrequency", value, b.ToString())
            End If
            ' UpdateFrequencyChanged is raised on every assignment, even when the interval did not
            ' change, unlike the other setters.
            UpdateTimer.Interval = value
            OnUpdateFrequencyChanged(New EventArgs)
        End Set
    End Property
    ''' <summary>
    ''' The clock's date and time.
    ''' </summary>
    <Category("Behavior")> _
    <Description("The clock's date and time.")> _
    Public Shadows ReadOnly Property Value() As DateTime
        Get
            Return _dateTime
        End Get
    End Property
    ''' <summary>
    ''' Kept in step with the control's size, and read when the region and the frame are built.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property Rectangle() As RectangleF
        Get
            Return _rect
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Radius() As Single
        Get
            Return _radius
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Initialized() As Boolean
        Get
            ' True only after all three arrays have been filled, whether by Load or by assignment.
            Return _bigMarkersInitalized And _smallMarkersInitalized And _symbolsInitalized
        End Get
    End Property

#End Region

#Region "Constructor (1)"

    ''' <summary>
    ''' Initalizes a new instance of the Clock class.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The current _radius is handed to each element's constructor, so it must be computed
        ' before them. Later size changes reach the elements through OnResize.
        SetClockRectangle()
        _hourHand = New Hand("HourHand", _radius, 0.65, 5, 0.2, 30)
        _minuteHand = New Hand("MinuteHand", _radius, 0.8, 5, 0.2, 6)
        _secondHand = New Hand("SecondHand", _radius, 0.9, 1, 0.2, 6)
        _centerPoint = New Center(_radius, 0.03)
        Me.HourHand.UpdateBasePath()
        Me.MinuteHand.UpdateBasePath()
        Me.SecondHand.UpdateBasePath()
        Me.CenterPoint.UpdateBasePath()
    End Sub

#End Region

#Region "Update Methods (3)"

    Private Sub UpdateTime()
        ' Value is UTC shifted by the offset, but its Kind stays Utc even though it holds the
        ' offset time, so calling ToLocalTime on it would shift it a second time. Example: UTC
        ' 10:15:00 with an offset of +02:00 gives 12:15:00.
        _dateTime = DateTime.UtcNow.AddTicks(_utcOffset.Ticks)
        ' prevSecond is a Static local, so it is kept per instance between calls and starts at -1.
        ' The first call therefore always raises TimeChanged.
        Static prevSecond As Integer = -1
        If _secondHand.Motion = HandMotion.Step Then
            _secondHand.Value = _dateTime.Second
        Else
            ' In sweep motion the second hand gets a fractional value, so it moves on every tick
            ' instead of once per second. Example: 12 s 345 ms gives 12.345.
            _secondHand.Value = _dateTime.Second + _dateTime.Millisecond / 1000
        End If
        If Me.MinuteHand.Motion = HandMotion.Step Then
            _minuteHand.Value = _dateTime.Minute
        Else
            ' Example: 7 min 30 s gives 7.5.
            _minuteHand.Value = _dateTime.Minute + _dateTime.Second / 60
        End If
        ' The hour value ignores Motion and seconds and runs from 0 to just under 24. Example:
        ' 15:30 gives 15.5.
        _hourHand.Value = _dateTime.Hour + _dateTime.Minute / 60
        ' After the first call, TimeChanged fires only when the seconds digit changes, which is
        ' about once per second at any update frequency. A UtcOffset change by whole minutes moves
        ' the hands but raises no TimeChanged.
        If prevSecond <> _dateTime.Second Then
            prevSecond = _dateTime.Second
            OnTimeChanged(New EventArgs)
        End If
    End Sub
    ''' <summary>
    ''' The clock is the largest square that fits the control, at its top-left corner. Example: a
    ''' 100 x 100 control gives a rect at 0,0 of 100 x 100 and a radius of 50.
    ''' </summary>
    Private Sub SetClockRectangle()
        Dim size As Single = Math.Min(Me.Width, Me.Height)
        _rect = New RectangleF(0, 0, size, size)
        _radius = size / 2
    End Sub
    Private Sub SetClockRegion()
        If (_borderStyle And BorderStyles.Round) <> 0 Then
            Dim circlePath As New GraphicsPath()
            ' The region ellipse starts one pixel further left and up than the frame ellipse drawn
            ' in OnFramePainting, so the 1-pixel outline stays inside the region. Example: a 100 x
            ' 100 rect at 0,0 gives a region ellipse spanning -1 to 100 and a frame spanning 0 to
            ' 99.
            circlePath.AddEllipse(_rect.X - 1, _rect.Y - 1, _rect.Width + 1, _rect.Height + 1)
            circlePath.CloseAllFigures()
            ' Region copies the path's outline, so the path can be disposed right after.
            Me.Region = New Region(circlePath)
            circlePath.Dispose()
        Else
            Dim rectPath As New GraphicsPath()
            rectPath.AddRectangle(_rect)
            rectPath.CloseAllFigures()
            Me.Region = New Region(rectPath)
            rectPath.Dispose()
        End If
    End Sub

#End Region

#Region "Initalize Methods (4)"

    ''' <summary>
    ''' Array elements cannot be WithEvents fields, so their events are wired here by hand, and
    ''' Dispose removes the same four handlers. Elements already in the current array are skipped.
    ''' A Nothing element throws NullReferenceException before the array is stored.
    ''' </summary>
    Private Sub InitalizeBigMarkers(ByVal markerArray() As Marker)
        For Each m As Marker In markerArray
            If _bigMarkersInitalized AndAlso Array.IndexOf(_bigMarkers, m) >= 0 Then Continue For
            AddHandler m.PropertyChanged, AddressOf Element_PropertyChanged
            AddHandler m.CustomElementRequest, AddressOf Elements_CustomElementRequest
            AddHandler m.ElementPainting, AddressOf BigMarkers_ElementPainting
            AddHandler m.ElementPainted, AddressOf BigMarkers_ElementPainted
            m.UpdateBasePath()
        Next
    End Sub

    Private Sub InitalizeSmallMarkers(ByVal markerArray() As Marker)
        For Each m As Marker In markerArray
            If _smallMarkersInitalized AndAlso Array.IndexOf(_smallMarkers, m) >= 0 Then Continue For
            AddHandler m.PropertyChanged, AddressOf Element_PropertyChanged
            AddHandler m.CustomElementRequest, AddressOf Elements_CustomElementRequest
            AddHandler m.ElementPainting, AddressOf SmallMarkers_ElementPainting
            AddHandler m.ElementPainted, AddressOf SmallMarkers_ElementPainted
            m.UpdateBasePath()
        Next
    End Sub

    ''' <summary>
    ''' Unlike the marker versions, this builds no base path.
    ''' </summary>
    Private Sub InitalizeSymbols(ByVal symbolArray() As Symbol)
        For Each s As Symbol In symbolArray
            If _symbolsInitalized AndAlso Array.IndexOf(_symbols, s) >= 0 Then Continue For
            AddHandler s.PropertyChanged, AddressOf Element_PropertyChanged
            AddHandler s.CustomSymbolPainting, AddressOf Symbols_ElementCustomPainting
            AddHandler s.ElementPainting, AddressOf Symbols_ElementPainting
            AddHandler s.ElementPainted, AddressOf Symbols_ElementPainted
        Next
    End Sub


#End Region

#Region "Other Methods (1)"

    Private Sub Clock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each block runs only when its array was not assigned before Load. Arrays set beforehand
        ' by the designer or by code are kept and are not replaced by defaults.
        If Not _smallMarkersInitalized Then
            Dim degrees As Integer
            For i As Integer = 0 To 59
                ' Index 0 sits at 90 degrees (12 o'clock), and the indices run clockwise in
                ' 6-degree steps. Negative results wrap, so i = 16 gives -6, stored as 354. The
                ' degrees also form the element name, e.g. "SmallMarker354".
                degrees = 90 - i * 6
                If degrees < 0 Then degrees += 360
                Dim sm As New Marker("SmallMarker" & degrees, _radius, 1, degrees, Color.Black, 1, 0.03, True)
                _smallMarkers(i) = sm
                AddHandler sm.PropertyChanged, AddressOf Element_PropertyChanged
                AddHandler sm.CustomElementRequest, AddressOf Elements_CustomElementRequest
                AddHandler sm.ElementPainting, AddressOf SmallMarkers_ElementPainting
                AddHandler sm.ElementPainted, AddressOf SmallMarkers_ElementPainted
                sm.UpdateBasePath()
            Next i
            _smallMarkersInitalized = True
        End If
        If Not _bigMarkersInitalized Then
            Dim degrees As Integer
            For i As Integer = 0 To 11
                ' Same layout in 30-degree steps: i = 3 gives 0 (3 o'clock), and i = 4 gives -30,
                ' stored as 330.
                degrees = 90 - i * 30
                If degrees < 0 Then degrees += 360
                Dim bm As New Marker("BigMarker" & degrees, _radius, 1, degrees, Color.Black, 1, 0.06)
                _bigMarkers(i) = bm
                AddHandler bm.PropertyChanged, AddressOf Element_PropertyChanged
                AddHandler bm.CustomElementRequest, AddressOf Elements_CustomElementRequest
                AddHandler bm.ElementPainting, AddressOf BigMarkers_ElementPainting
                AddHandler bm.ElementPainted, AddressOf BigMarkers_ElementPainted
                bm.UpdateBasePath()
            Next i
            _bigMarkersInitalized = True
        End If
        If Not _symbolsInitalized Then
            Dim degrees As Integer
            For i As Integer = 0 To 11
                degrees = 90 - i * 30
                If degrees < 0 Then degrees += 360
                Dim s As New Symbol("Symbol" & degrees, _radius, 0.82, degrees, i, New Point(1, 1))
                _symbols(i) = s
                AddHandler s.PropertyChanged, AddressOf Element_PropertyChanged
                AddHandler s.CustomSymbolPainting, AddressOf Symbols_ElementCustomPainting
                AddHandler s.ElementPainting, AddressOf Symbols_ElementPainting
                AddHandler s.ElementPainted, AddressOf Symbols_ElementPainted
            Next i
            _symbolsInitalized = True
        End If
        ' Sets the hands to the current time before the first timer tick, so the first paint
        ' already shows the current time.
        UpdateTime()
    End Sub

    Private Sub UpdateTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateTimer.Tick
        UpdateTime()
    End Sub

    Private Sub Clock_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        ' Disabling the control stops the clock and enabling it restarts it. A Running value set
        ' by hand is overridden at the next Enabled change.
        Me.Running = Me.Enabled
    End Sub

    ''' <summary>
    ''' The original sender is passed on, so a handler can tell which element asks for a path.
    ''' </summary>
    Private Sub Elements_CustomElementRequest(ByVal sender As Object, ByVal e As CustomElementEventArgs) Handles _hourHand.CustomElementRequest, _minuteHand.CustomElementRequest, _secondHand.CustomElementRequest, _centerPoint.CustomElementRequest
        RaiseEvent CustomElementRequest(sender, e)
    End Sub

    Private Sub _hourHand_ElementPainted(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _hourHand.ElementPainted
        RaiseEvent HourHandPainted(sender, e)
    End Sub

    Private Sub _hourHand_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _hourHand.ElementPainting
        RaiseEvent HourHandPainting(sender, e)
    End Sub

    Private Sub _minuteHand_ElementPainted(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _minuteHand.ElementPainted
        RaiseEvent MinuteHandPainted(sender, e)
    End Sub

    Private Sub _minuteHand_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _minuteHand.ElementPainting
        RaiseEvent MinuteHandPainting(sender, e)
    End Sub

    Private Sub _secondHand_ElementPainted(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _secondHand.ElementPainted
        RaiseEvent SecondHandPainted(sender, e)
    End Sub

    Private Sub _secondHand_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _secondHand.ElementPainting
        RaiseEvent SecondHandPainting(sender, e)
    End Sub

    Private Sub _centerPoint_ElementPainted(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _centerPoint.ElementPainted
        RaiseEvent CenterPointPainted(sender, e)
    End Sub

    Private Sub _centerPoint_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _centerPoint.ElementPainting
        RaiseEvent CenterPointPainting(sender, e)
    End Sub

    Private Sub BigMarkers_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs)
        RaiseEvent BigMarkerPainting(sender, e)
    End Sub

    Private Sub BigMarkers_ElementPainted(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent BigMarkerPainted(sender, e)
    End Sub

    Private Sub SmallMarkers_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs)
        RaiseEvent SmallMarkerPainting(sender, e)
    End Sub

    Private Sub SmallMarkers_ElementPainted(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent SmallMarkerPainted(sender, e)
    End Sub

    Private Sub Symbols_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs)
        RaiseEvent SymbolPainting(sender, e)
    End Sub

    Private Sub Symbols_ElementPainted(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent SymbolPainted(sender, e)
    End Sub

    Private Sub Symbols_ElementCustomPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent CustomSymbolPainting(sender, e)
    End Sub
    ''' <summary>
    ''' Any element property change repaints the whole clock before the change is forwarded.
    ''' </summary>
    Private Sub Element_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _hourHand.PropertyChanged, _minuteHand.PropertyChanged, _secondHand.PropertyChanged, _centerPoint.PropertyChanged
        Me.Invalidate(False)
        RaiseEvent ElementPropertyChanged(sender, e)
    End Sub

#End Region

#Region "Override Methods (3)"

    ''' <summary>
    ''' The paint order decides the stacking. Markers sit under the symbols and symbols under the
    ''' hands. The second hand lies over the minute and hour hands, the center point over all hands,
    ''' and the frame over everything.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' This only raises BackgroundPaint and fills nothing, so whatever a handler draws ends up
        ' under all elements.
        OnBackgroundPaint(e)
        For Each m As Marker In _smallMarkers
            m.Paint(e)
        Next
        OnSmallMarkersPainted(e)
        For Each m As Marker In _bigMarkers
            m.Paint(e)
        Next
        OnBigMarkersPainted(e)
        For Each s As Symbol In _symbols
            s.Paint(e)
        Next
        OnSymbolsPainted(e)
        _hourHand.Paint(e)
        _minuteHand.Paint(e)
        _secondHand.Paint(e)
        _centerPoint.Paint(e)
        OnFramePainting(e)
        ' MyBase.OnPaint runs last, so handlers of the control's Paint event draw on top of the
        ' whole clock.
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' SetClockRegion reads _rect, so it has to follow SetClockRectangle.
        SetClockRectangle()
        SetClockRegion()
        _centerPoint.ClockRadius = _radius
        _hourHand.ClockRadius = _radius
        _minuteHand.ClockRadius = _radius
        _secondHand.ClockRadius = _radius
        ' The marker and symbol arrays hold Nothing until Load or an assignment fills them, so
        ' they are touched only once their flag is set. The hands exist from the constructor and
        ' are always updated.
        If _bigMarkersInitalized Then
            For Each m As Marker In _bigMarkers
                m.ClockRadius = _radius
            Next
        End If
        If _smallMarkersInitalized Then
            For Each m As Marker In _smallMarkers
                m.ClockRadius = _radius
            Next
        End If
        If _symbolsInitalized Then
            For Each s As Symbol In _symbols
                s.ClockRadius = _radius
            Next
        End If
    End Sub

#End Region

#Region "On Methods (8)"

    ''' <summary>
    ''' Raises the "TimeChanged" event.
    ''' </summary>
    ''' <param name="e">Holds single-threaded-safe event arguments.</param>
    Protected Overridable Sub OnTimeChanged(ByVal e As EventArgs)
        RaiseEvent TimeChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Raises the "UtcChanged" event.
    ''' </summary>
    ''' <param name="e">Holds single-threaded-safe event arguments.</param>
    Protected Overridable Sub OnUtcChanged(ByVal e As EventArgs)
        RaiseEvent UtcChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Raises the "FrameColorChanged" event.
    ''' </summary>
    ''' <param name="e">Holds single-threaded-safe event arguments.</param>
    Protected Overridable Sub OnFrameColorChanged(ByVal e As EventArgs)
        RaiseEvent FrameColorChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Raises the "BorderStyleChanged" event.
    ''' </summary>
    ''' <param name="e">Holds single-threaded-safe event arguments.</param>
    Protected Overridable Sub OnBorderStyleChanged(ByVal e As EventArgs)
        RaiseEvent BorderStyleChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Raises the "UpdateFrequencyChanged" event.
    ''' </summary>
    ''' <param name="e">Holds single-threaded-safe event arguments.</param>
    Protected Overridable Sub OnUpdateFrequencyChanged(ByVal e As EventArgs)
        RaiseEvent UpdateFrequencyChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Raises the "ClockRunningChanged" event.
    ''' </summary>
    ''' <param name="e">Holds single-threaded-safe event arguments.</param>
    Protected Overridable Sub OnClockRunningChanged(ByVal e As EventArgs)
        RaiseEvent ClockRunningChanged(Me, e)
    End Sub
    Protected Overridable Sub OnBackgroundPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent BackgroundPaint(Me, e)
    End Sub
    Protected Overridable Sub OnSmallMarkersPainted(ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent SmallMarkersPainted(Me, e)
    End Sub
    Protected Overridable Sub OnBigMarkersPainted(ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent BigMarkersPainted(Me, e)
    End Sub
    Protected Overridable Sub OnSymbolsPainted(ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent SymbolsPainted(Me, e)
    End Sub
    Protected Overridable Sub OnFramePainting(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' FramePainting is raised before the frame is drawn and FramePainted after it. Both come
        ' after all elements have been painted.
        RaiseEvent FramePainting(Me, e)
        ' The pen is created on every paint and disposed before FramePainted is raised.
        Dim p As New Pen(_frameColor)
        If (_borderStyle And BorderStyles.RoundFrame) <> 0 Then
            ' DrawEllipse and DrawRectangle cover width + 1 pixels, hence the -1 to keep the
            ' outline inside the control. Both flags may be set, and then both outlines are drawn.
            e.Graphics.DrawEllipse(p, _rect.X, _rect.Y, _rect.Width - 1, _rect.Height - 1)
        End If
        If (_borderStyle And BorderStyles.FixedSingle) <> 0 Then
            e.Graphics.DrawRectangle(p, _rect.X, _rect.Y, _rect.Width - 1, _rect.Height - 1)
        End If
        p.Dispose()
        OnFramePainted(e)
    End Sub
    Protected Overridable Sub OnFramePainted(ByVal e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent FramePainted(Me, e)
    End Sub

#End Region

End Class
