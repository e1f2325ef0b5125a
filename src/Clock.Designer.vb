<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Clock
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
                UpdateTimer.Enabled = False
                _hourHand.Dispose()
                _minuteHand.Dispose()
                _secondHand.Dispose()
                _centerPoint.Dispose()
                If _smallMarkersInitalized Then
                    For Each m As Marker In _smallMarkers
                        RemoveHandler m.PropertyChanged, AddressOf Element_PropertyChanged
                        RemoveHandler m.CustomElementRequest, AddressOf Elements_CustomElementRequest
                        RemoveHandler m.ElementPainting, AddressOf SmallMarkers_ElementPainting
                        RemoveHandler m.ElementPainted, AddressOf SmallMarkers_ElementPainted
                        m.Dispose()
                    Next
                End If
                If _bigMarkersInitalized Then
                    For Each m As Marker In _bigMarkers
                        RemoveHandler m.PropertyChanged, AddressOf Element_PropertyChanged
                        RemoveHandler m.CustomElementRequest, AddressOf Elements_CustomElementRequest
                        RemoveHandler m.ElementPainting, AddressOf BigMarkers_ElementPainting
                        RemoveHandler m.ElementPainted, AddressOf BigMarkers_ElementPainted
                        m.Dispose()
                    Next
                End If
                If _symbolsInitalized Then
                    For Each s As Symbol In _symbols
                        RemoveHandler s.PropertyChanged, AddressOf Element_PropertyChanged
                        RemoveHandler s.CustomSymbolPainting, AddressOf Symbols_ElementCustomPainting
                        RemoveHandler s.ElementPainting, AddressOf Symbols_ElementPainting
                        RemoveHandler s.ElementPainted, AddressOf Symbols_ElementPainted
                        s.Dispose()
                    Next
                End If
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.UpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'UpdateTimer
        '
        Me.UpdateTimer.Enabled = True
        '
        'Clock2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.DoubleBuffered = True
        Me.Name = "Clock2"
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Updates the clock's time (DateTime) every 100 milliseconds (10 times per second).
    ''' </summary>
    Private WithEvents UpdateTimer As System.Windows.Forms.Timer

End Class
