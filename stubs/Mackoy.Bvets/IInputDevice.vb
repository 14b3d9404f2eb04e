' Stand-in for the train simulator's plug-in interface, which no registry serves: only the
' members that the plug-in and the host program in stubs/Host use.
Imports System.Windows.Forms

Namespace Mackoy.Bvets

    Public Delegate Sub InputEventHandler(ByVal sender As Object, ByVal e As InputEventArgs)

    Public Interface IInputDevice
        Inherits IDisposable
        Event KeyDown As InputEventHandler
        Event KeyUp As InputEventHandler
        Event LeverMoved As InputEventHandler
        Sub [Load](ByVal settingsPath As String)
        Sub Configure(ByVal owner As IWin32Window)
        Sub SetAxisRanges(ByVal ranges As Integer()())
        Sub Tick()
    End Interface

    Public Class InputEventArgs
        Inherits EventArgs

        Public Sub New(ByVal axis As Integer, ByVal value As Integer)
            Me.Axis = axis
            Me.Value = value
        End Sub

        Public ReadOnly Property Axis As Integer
        Public ReadOnly Property Value As Integer
    End Class

End Namespace
