Imports System.Drawing.Drawing2D

''' <summary>
''' Event data for a custom hand shape. Disposing these args also disposes CustomPath, so a
''' handler must not keep using that path afterwards.
''' </summary>
<DebuggerNonUserCode()>
Public Class CustomElementEventArgs : Inherits EventArgs : Implements IDisposable

	Private _customPath As GraphicsPath

	Public Property CustomPath() As GraphicsPath
		Get
			Return _customPath
		End Get
		Set(ByVal value As GraphicsPath)
			_customPath = value
		End Set
	End Property

	' IDisposable
	Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				If _customPath IsNot Nothing Then _customPath.Dispose()
			End If
		End If
		' Set even when disposing is False, so later Dispose calls do nothing.
		Me.disposedValue = True
	End Sub

#Region " IDisposable Support "
	' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
	Public Overloads Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region

	Private disposedValue As Boolean

End Class
