' Stand-in for the train simulator that loads input-device plug-ins: it does the host's part and
' no more, and prints each event that the plug-in raises.
' Usage: Host.exe PLUGIN.dll SETTINGS_FOLDER TICKS [configure]
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Mackoy.Bvets

Module Host

    Function Main(ByVal args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: Host.exe PLUGIN.dll SETTINGS_FOLDER TICKS [configure]")
            Return 2
        End If
        Dim plugin As Assembly = Assembly.LoadFrom(Path.GetFullPath(args(0)))
        Dim deviceType As Type = plugin.GetTypes().First(Function(t) GetType(IInputDevice).IsAssignableFrom(t) AndAlso Not t.IsAbstract)
        Using device As IInputDevice = CType(Activator.CreateInstance(deviceType), IInputDevice)
            AddHandler device.LeverMoved, Sub(sender, e) Print("LeverMoved", e)
            AddHandler device.KeyDown, Sub(sender, e) Print("KeyDown", e)
            AddHandler device.KeyUp, Sub(sender, e) Print("KeyUp", e)
            device.Load(Path.GetFullPath(args(1)))
            device.SetAxisRanges({New Integer() {-1, 1}, New Integer() {-9, 5}})
            If args.Length > 3 AndAlso args(3) = "configure" Then device.Configure(Nothing)
            For i As Integer = 1 To Integer.Parse(args(2))
                device.Tick()
                Application.DoEvents()
                Thread.Sleep(16)
            Next
        End Using
        Return 0
    End Function

    Private Sub Print(ByVal name As String, ByVal e As InputEventArgs)
        Console.WriteLine("{0} axis {1} value {2}", name, e.Axis, e.Value)
    End Sub

End Module
