Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Xunit

' The plug-in keeps its settings and handles in module-level globals, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives MtcInterface as the host does: Load on a settings folder, Tick on a device file of
''' reports, Configure, and the events that come back. The dialogs are answered from a timer.
''' </summary>
Public Class MtcInterfaceTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly events As New List(Of String)
    Private ReadOnly device As New MtcInterface()

    Public Sub New()
        settings = New SettingClass()
        Directory.CreateDirectory(folder)
        For Each name In {"MtcConfig.ini", "MasconTypeA.ini", "MasconTypeB.ini"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), Path.Combine(folder, name))
        Next
        AddHandler device.LeverMoved, Sub(sender, e) events.Add("Lever " & e.Axis & " " & e.Value)
        AddHandler device.KeyDown, Sub(sender, e) events.Add("Down " & e.Axis & " " & e.Value)
        AddHandler device.KeyUp, Sub(sender, e) events.Add("Up " & e.Axis & " " & e.Value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        device.closeHandler()
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>A controller report: &amp;H54, reverser and notch code, buttons.</summary>
    Private Shared Function Report(ByVal code As Byte, Optional ByVal buttons As Byte = &H80) As Byte()
        Return {&H54, code, buttons, 0, 0, 0, 0, 0}
    End Function

    ''' <summary>Loads the plug-in on the device file of reports, choosing profile in the dialog.</summary>
    Private Sub LoadWith(ByVal profile As Integer, ByVal ParamArray reports As Byte()())
        Dim deviceFile As String = Path.Combine(folder, "device.bin")
        File.WriteAllBytes(deviceFile, reports.SelectMany(Function(r) r).ToArray())
        Environment.SetEnvironmentVariable("MTC_DEVICE", If(reports.Length = 0, Nothing, deviceFile))
        WhenShown(Of ChooseMasconTypeDialog)(Sub(dialog)
                                                   dialog.ListBox1.SelectedIndex = profile - 1
                                                   dialog.OK_Button.PerformClick()
                                               End Sub)
        device.Load(folder)
    End Sub

    ''' <summary>Acts on the next showing of a form of type T, from a timer, as a user would.</summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal action As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                                   If f Is Nothing Then Return
                                   timer.Dispose()
                                   action(f)
                               End Sub
        timer.Start()
    End Sub

    Private Function TickAll(ByVal count As Integer) As String()
        events.Clear()
        For i As Integer = 1 To count
            device.Tick()
        Next
        Return events.ToArray()
    End Function

    <Fact>
    Public Sub TickTurnsReportsIntoLeverAndKeyEvents()
        ' Profile A: notch &H0A is P1, reverser &H00 is forward; ButtonC (bit 4) is setting 2,
        ' with or without bit 7.
        LoadWith(1, Report(&HA), Report(&HA, &H90), Report(&HA), Report(&HA, &H10), Report(&HA, &H0))
        Assert.Equal({"Lever 3 1", "Lever 0 1",
                      "Lever 3 1", "Lever 0 1", "Down -1 2",
                      "Lever 3 1", "Lever 0 1", "Up -1 2",
                      "Lever 3 1", "Lever 0 1", "Down -1 2",
                      "Lever 3 1", "Lever 0 1", "Up -1 2"}, TickAll(5))
    End Sub

    <Fact>
    Public Sub TickWithoutDeviceRaisesNothing()
        LoadWith(1)
        Assert.Empty(TickAll(2))
    End Sub

    <Fact>
    Public Sub ChosenProfileDecidesTheCodes()
        ' Profile B: notch &H0A is P2, reverser &H00 is back, and EB is its own code, here &H0E.
        Dim profileB As String = Path.Combine(folder, "MasconTypeB.ini")
        File.WriteAllText(profileB, File.ReadAllText(profileB).Replace("EB=00", "EB=0E"))
        LoadWith(2, Report(&HA), Report(&HE))
        Assert.Equal({"Lever 3 2", "Lever 0 -1", "Lever 3 -9", "Lever 0 -1"}, TickAll(2))
    End Sub

    <Theory>
    <InlineData("vers", "MtcInterface Settings 0.99", "UnvalidVersionException")>
    <InlineData("password", "0000", "UnvalidParityException")>
    Public Sub LoadRefusesAnotherVersionOrPassword(ByVal key As String, ByVal value As String, ByVal exceptionName As String)
        Dim config As String = Path.Combine(folder, "MtcConfig.ini")
        File.WriteAllText(config, Regex.Replace(File.ReadAllText(config), "(?m)^" & key & "=.*$", key & "=" & value))
        Dim ex As Exception = Record.Exception(Sub() device.Load(folder))
        Assert.Equal(exceptionName, ex?.GetType().Name)
    End Sub

    <Fact>
    Public Sub ConfigureOkSavesButtonAndAppliesNotchOption()
        LoadWith(1, Report(&H0), Report(&H0, &H90))
        WhenShown(Of ConfigForm)(Sub(form)
                                     form.ComboBoxC.SelectedIndex = 6
                                     form.CheckBoxEBToB8.Checked = True
                                     form.OK_Button.PerformClick()
                                 End Sub)
        device.Configure(Nothing)
        Assert.Contains("ButtonC=6", File.ReadAllLines(Path.Combine(folder, "MtcConfig.ini")))
        ' EB (&H00) goes out as B8, and ButtonC as setting 6: axis -2, key 2.
        Assert.Equal({"Lever 3 -8", "Lever 0 1", "Lever 3 -8", "Lever 0 1", "Down -2 2"}, TickAll(2))
    End Sub

    <Fact>
    Public Sub ConfigureReconnectShowsTheFormAgainAndCancelKeepsSettings()
        LoadWith(1, Report(&HA, &H90))
        Dim shown As Integer = 0
        WhenShown(Of ConfigForm)(Sub(form)
                                     shown += 1
                                     WhenShown(Of ConfigForm)(Sub(again)
                                                                  shown += 1
                                                                  again.ComboBoxC.SelectedIndex = 6
                                                                  again.Cancel_Button.PerformClick()
                                                              End Sub)
                                     form.ReconnectButton.PerformClick()
                                 End Sub)
        device.Configure(Nothing)
        Assert.Equal(2, shown)
        Assert.Contains(DebugTrace.DebugDataAsArray.Cast(Of String)(), Function(line) line.EndsWith("Reconnection() P5 e"))
        Assert.Contains("ButtonC=2", File.ReadAllLines(Path.Combine(folder, "MtcConfig.ini")))
        Assert.Equal({"Lever 3 1", "Lever 0 1", "Down -1 2"}, TickAll(1))
    End Sub

    <Theory>
    <InlineData(&H3, False, "Lever 3 -6")>
    <InlineData(&HD, True, "Lever 3 5")>
    Public Sub ConvertNotchCodeToRangesRaisesWhatTickRaises(ByVal code As Byte, ByVal p4ToP5 As Boolean, ByVal expected As String)
        ' Profile A: &H03 is B6 and &H0D is P4, sent as P5 with P4ToP5.
        LoadWith(1, Report(code))
        settings.P4ToP5 = p4ToP5
        Dim fromTick As String = TickAll(1)(0)
        events.Clear()
        device.ConvertNotchCodeToRanges(code, 0)
        Assert.Equal({expected}, events)
        Assert.Equal(expected, fromTick)
    End Sub

    <Fact>
    Public Sub CheckUsbReturnsTheDeviceIds()
        Environment.SetEnvironmentVariable("MTC_DEVICE_ID", "1234:abcd")
        LoadWith(1, Report(&HA))
        Assert.Equal(New UInt16() {&H1234, &HABCD}, device.checkUSB(h))
    End Sub
End Class
