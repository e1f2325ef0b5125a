Imports System
Imports System.Drawing.Drawing2D

''' <summary>
''' Values that represents analog clock's symbol style.
''' </summary>
Public Enum SymbolStyle
    ''' <summary>
    ''' Numeric symbol style.
    ''' </summary>
    Numeric
    ''' <summary>
    ''' Classic symbol style.
    ''' </summary>
    Classic
    ''' <summary>
    ''' Use this value if you handle the 'CustomSymbolPainting' event.
    ''' </summary>
    Custom
End Enum

''' <summary>
''' Represents analog clock's tick style.
''' </summary>
Public Enum MarkerStyle
    ''' <summary>
    ''' Regular tick style.
    ''' </summary>
    Regular
    ''' <summary>
    ''' Ring tick style.
    ''' </summary>
    Ring
    ''' <summary>
    ''' Triangle tick style.
    ''' </summary>
    Triangle
    ''' <summary>
    ''' Use this value if you handle the 'CustomElementRequest' event.
    ''' </summary>
    Custom
End Enum

''' <summary>
''' Represents analog clock's hand style.
''' </summary>
Public Enum HandStyle
    ''' <summary>
    ''' Regular hand style.
    ''' </summary>
    Regular
    ''' <summary>
    ''' Pointed style.
    ''' </summary>
    Pointed
    ''' <summary>
    ''' Use this style if you handle the 'CustomElementRequest' event.
    ''' </summary>
    Custom
End Enum

''' <summary>
''' Represent analog clock's center dot style.
''' </summary>
Public Enum CenterStyle
    ''' <summary>
    ''' Regular center dot.
    ''' </summary>
    Regular
    ''' <summary>
    ''' Star-Shaped dot.
    ''' </summary>
    Star8
    ''' <summary>
    ''' Octagon center dot.
    ''' </summary>
    Octagon
    ''' <summary>
    ''' Use this style if you handle the 'CustomElementRequest' event.
    ''' </summary>
    Custom
End Enum

''' <summary>
''' Represents analog clock's motion mode.
''' </summary>
Public Enum HandMotion
    ''' <summary>
    ''' Step motion mode.
    ''' </summary>
    [Step]
    ''' <summary>
    ''' Sweep motion mode.
    ''' </summary>
    Sweep
End Enum

''' <summary>
''' Represents smooth mode.
''' </summary>
Public Enum SmoothMode
    ''' <summary>
    ''' Default smooth mode.
    ''' </summary>
    [Default]
    ''' <summary>
    ''' High speed smooth mode.
    ''' </summary>
    HighSpeed
    ''' <summary>
    ''' High quality smooth mode.
    ''' </summary>
    HighQuality
    ''' <summary>
    ''' No smoothing.
    ''' </summary>
    None
    ''' <summary>
    ''' Anti-Alias smooth mode.
    ''' </summary>
    AntiAlias
End Enum

''' <summary>
''' The PaintObject specifies painting by a Pen or a Brush.
''' </summary>
Public Enum PaintObject
    ''' <summary>
    ''' Pen object.
    ''' </summary>
    Pen
    ''' <summary>
    ''' Brush object.
    ''' </summary>
    Brush
End Enum

''' <summary>
''' Indicates clock's borders style.
''' </summary>
<Flags()> _
Public Enum BorderStyles
    ''' <summary>
    ''' No borders.
    ''' </summary>
    None = 0
    ''' <summary>
    ''' Round borders.
    ''' </summary>
    Round = 1
    ''' <summary>
    ''' Fixed single borders.
    ''' </summary>
    FixedSingle = 2
    ''' <summary>
    ''' Round borders Thickness of a quarter of the Radius.
    ''' </summary>
    RoundFrame = 4
    ''' <summary>
    ''' Round fixed single borders.
    ''' </summary>
    RoundFixedSingle = 3
    ''' <summary>
    ''' Fixed single round frame borders.
    ''' </summary>
    FixedSingleRoundFrame = 6
End Enum
