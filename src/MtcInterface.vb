' Reads eight-byte reports from a USB controller through uusbd.dll and turns them into host input
' events: lever positions on axes 3 and 0, and key presses and releases. Load reads the settings
' file and opens the device and a pipe on it, keeping the pipe handle h0 that each Tick reads
' from. Configure and Reconnection close and reopen the same handles. Tick decodes only reports
' whose first byte is &H54 and matches the second byte against the configured notch and reverser
' codes. It reads button bits from the third byte, and per-button flags make each press and
' release fire once.
Imports System
Imports System.Management 'System.Management参照必須．
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Mackoy.Bvets

Public Class MtcInterface
    Implements IInputDevice


    Private text As String
    ''' <summary>
    ''' Holds nine bytes (indexes 0 to 8). ReadFile in Tick fills at most the first eight, and
    ''' decoding reads bytes 0 to 2, while the hex dump walks all nine.
    ''' </summary>
    Private buffer(8) As Byte
    Private lastword As String = 0
    ''' <summary>
    ''' Each *_Pushed flag holds the last state Tick reported for one button bit, so a key event
    ''' fires only when the bit differs from it. ButtonA_Pushed follows bit 2 and ButtonA_WellPushed
    ''' bit 3 of the third report byte.
    ''' </summary>
    Private ButtonA_Pushed As Boolean
    Private ButtonA_WellPushed As Boolean
    Private ButtonB_Pushed As Boolean
    Private ButtonC_Pushed As Boolean
    Private ButtonD_Pushed As Boolean
    Private ButtonUp_Pushed As Boolean
    Private ButtonDown_Pushed As Boolean
    Private ButtonLeft_Pushed As Boolean
    Private ButtonRight_Pushed As Boolean
    Private ButtonSelect_Pushed As Boolean
    Private ButtonStart_Pushed As Boolean
    Private ButtonAts_Pushed As Boolean

    ''' <summary>
    ''' Passed with PASSWORD and the ini path to settings.Load each time Load runs.
    ''' </summary>
    Private Const PLUGIN_VERSION As String = "MtcInterface Settings 1.00"
    Private Const PASSWORD As String = "DD9B625076F005853981B0012C1CC7AA0220BF06B4FEDE33A1F5619BBF2E6A5A"

    ''' <summary>
    ''' Receives the byte count ReadFile reports in Tick.
    ''' </summary>
    Private readbytes As Integer = 0

    Private words() As String

    Private splitkeyword As String
    Private usbDescriptor As Structures.USB_DEVICE_DESCRIPTOR

    ''' <summary>
    ''' Uusbd_Open returns the device handle kept in h, and Uusbd_OpenPipe opens a pipe on that
    ''' handle, kept in h0, which Tick reads through kernel32 ReadFile like a file handle.
    ''' </summary>
    Private Declare Function Uusbd_GetDeviceDescriptor Lib "..\uusbd.dll" (ByVal husb As IntPtr, ByRef descriptor As Structures.USB_DEVICE_DESCRIPTOR) As Boolean
    Private Declare Function Uusbd_Open Lib "..\uusbd.dll" () As IntPtr
    Private Declare Sub Uusbd_Close Lib "..\uusbd.dll" (ByVal husb As IntPtr)
    Private Declare Function Uusbd_OpenPipe Lib "..\uusbd.dll" (ByVal husb As IntPtr, ByVal interface_num As Byte, ByVal pipe_num As Byte) As IntPtr
    Private Declare Function Uusbd_ResetDevice Lib "..\uusbd.dll" (ByVal husb As IntPtr) As Boolean

    <DllImport("kernel32.dll")>
    Public Shared Function ReadFile(ByVal hFile As IntPtr, ByVal lpBuffer As Byte(), ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll")>
    Private Shared Function SetForegroundWindow(ByVal hWnd As IntPtr) As Object
    End Function

    Public Event KeyDown As InputEventHandler Implements IInputDevice.KeyDown
    Public Event KeyUp As InputEventHandler Implements IInputDevice.KeyUp
    Public Event LeverMoved As InputEventHandler Implements IInputDevice.LeverMoved

    ''' <summary>
    ''' Shows the settings form modally; while reconnect is true after it closes, the device is
    ''' reopened and the same form is shown again. The form is disposed only when the loop ends with
    ''' reconnect false.
    ''' </summary>
    Public Sub Configure(ByVal owner As IWin32Window) Implements IInputDevice.Configure
        Dim f As ConfigForm = New ConfigForm()
        Do
            f.ShowDialog(owner)
            If reconnect Then Me.Reconnection()
        Loop While reconnect
        f.Dispose()
    End Sub

    ''' <summary>
    ''' Settings must be loaded before the first Tick, since every decode compares report bytes with
    ''' settings.NotchCode and the button settings.
    ''' </summary>
    Public Sub [Load](ByVal settingsPath As String) Implements IInputDevice.Load
        settings.Load(settingsPath + "\MtcConfig.ini", PLUGIN_VERSION, PASSWORD)

        Me.openHandler()

        ' Shown modally with no owner, so Load does not return until this dialog closes.
        Dim masconTypeDialog As New ChooseMasconTypeDialog

        masconTypeDialog.ShowDialog()

        ' Both tables are indexed by a button's setting value: indexes 0 to 3 give axis -1 with
        ' keys 0 to 3, and indexes 4 to 13 give axis -2 with keys 0 to 9. For example, a setting
        ' of 6 raises (-2, 2); a setting outside 0 to 13 throws IndexOutOfRangeException in Tick.
        axisTable = {-1, -1, -1, -1, -2, -2, -2, -2, -2, -2, -2, -2, -2, -2}
        keyCodeTable = {0, 1, 2, 3, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9}

    End Sub

    ''' <summary>
    ''' Expects a notch code already split from the report byte, a value from 0 to 15 as Tick gets
    ''' with Mod 16; a code matching nothing raises no event.
    ''' </summary>
    Public Sub ConvertNotchCodeToRanges(ByVal NotchCode As Byte, ByVal RecentNotchCode As Byte)
        ' Raises the notch's LeverMoved on axis 3 as Tick does: the first matching code wins, in
        ' the order EB, B8 down to B1, N, P1 to P5.
        If NotchCode = settings.NotchCode.EB Then
            Me.onLeverMoved(3, If(settings.EBToB8, -8, -9))
        ElseIf NotchCode = settings.NotchCode(8) Then
            Me.onLeverMoved(3, If(settings.B8Skip, -9, -8))
        ElseIf NotchCode = settings.NotchCode(7) Then
            Me.onLeverMoved(3, -7)
        ElseIf NotchCode = settings.NotchCode(6) Then
            Me.onLeverMoved(3, -6)
        ElseIf NotchCode = settings.NotchCode(5) Then
            Me.onLeverMoved(3, -5)
        ElseIf NotchCode = settings.NotchCode(4) Then
            Me.onLeverMoved(3, -4)
        ElseIf NotchCode = settings.NotchCode(3) Then
            Me.onLeverMoved(3, -3)
        ElseIf NotchCode = settings.NotchCode(2) Then
            Me.onLeverMoved(3, -2)
        ElseIf NotchCode = settings.NotchCode(1) Then
            Me.onLeverMoved(3, -1)
        ElseIf NotchCode = settings.NotchCode.Nutral Then
            Me.onLeverMoved(3, 0)
        ElseIf NotchCode = settings.NotchCode.Power(1) Then
            Me.onLeverMoved(3, 1)
        ElseIf NotchCode = settings.NotchCode.Power(2) Then
            Me.onLeverMoved(3, 2)
        ElseIf NotchCode = settings.NotchCode.Power(3) Then
            Me.onLeverMoved(3, 3)
        ElseIf NotchCode = settings.NotchCode.Power(4) Then
            Me.onLeverMoved(3, If(settings.P4ToP5, 5, 4))
        ElseIf NotchCode = settings.NotchCode.Power(5) Then
            Me.onLeverMoved(3, If(settings.P5disable, 4, 5))
        End If
    End Sub

    ''' <summary>
    ''' Accepts either the configured reverser code or that code plus &amp;H10. For example, if
    ''' REVERSER_F is &amp;H20, both &amp;H20 and &amp;H30 raise (0, 1). Checks run F, N, B, so with
    ''' overlapping codes the earlier one wins, and a code matching none raises nothing.
    ''' </summary>
    Public Sub ConvertReverserCodeToRanges(ByVal NotchCode As Byte, ByVal RecentNotchCode As Byte)
        If NotchCode = settings.NotchCode.Reverser(MasconKey.REVERSER_F) Or NotchCode = settings.NotchCode.Reverser(MasconKey.REVERSER_F) + Convert.ToByte("10", 16) Then
            Me.onLeverMoved(0, 1)
        ElseIf NotchCode = settings.NotchCode.Reverser(MasconKey.REVERSER_N) Or NotchCode = settings.NotchCode.Reverser(MasconKey.REVERSER_N) + Convert.ToByte("10", 16) Then
            Me.onLeverMoved(0, 0)
        ElseIf NotchCode = settings.NotchCode.Reverser(MasconKey.REVERSER_B) Or NotchCode = settings.NotchCode.Reverser(MasconKey.REVERSER_B) + Convert.ToByte("10", 16) Then
            Me.onLeverMoved(0, -1)

        Else

        End If


    End Sub

    ''' <summary>
    ''' The host's ranges are ignored; the values reported come only from the fixed numbers in this
    ''' class and the settings flags.
    ''' </summary>
    Public Sub SetAxisRanges(ByVal ranges As Integer()()) Implements IInputDevice.SetAxisRanges
    End Sub

    ''' <summary>
    ''' Each call reads one report and may raise up to two LeverMoved events (notch, then reverser)
    ''' and at most one key event.
    ''' </summary>
    Public Sub Tick() Implements IInputDevice.Tick

        Dim frame As String
        ' -1 is the Win32 invalid-handle value, so when the pipe did not open no read is tried.
        If h0 = New IntPtr(-1) Then
            Return
        End If


        ' A failed read leaves the buffer as it was, so nothing is decoded this tick.
        If Not ReadFile(h0, buffer, 8, readbytes, Nothing) Then Return

        ' Builds the debug hex dump; bytes are written without padding, so &H05 gives "5" and &H50
        ' gives "50", and the digits of adjacent bytes run together.
        notchdata = ""
        For Each data As Byte In buffer

            notchdata += Convert.ToString(data, 16)

        Next


        Debug.Print(notchdata)


        ' Only a first byte of &H54 is decoded; any other report raises nothing.
        If buffer(0) = Convert.ToInt32("54", 16) Then

            ' The low four bits are the notch code: for buffer(1) = &H35, 53 Mod 16 = 5.
            Dim NotchCode As Byte = buffer(1) Mod 16 'ノッチ検出
            ' Select Case takes the first matching Case, so if two settings hold the same code the
            ' earlier position wins. A code matching none raises nothing, but the reverser and
            ' buttons are still decoded.
            Select Case NotchCode
                Case settings.NotchCode.EB
                    ' With EBToB8 the EB code reports -8, the same as B8; otherwise it reports -9.
                    If settings.EBToB8 Then
                        Me.onLeverMoved(3, -8)
                    Else
                        Me.onLeverMoved(3, -9)
                    End If
                Case settings.NotchCode(8)
                    ' With B8Skip the B8 code reports -9, the value EB gives by default.
                    If settings.B8Skip Then
                        Me.onLeverMoved(3, -9)
                    Else
                        Me.onLeverMoved(3, -8)
                    End If
                Case settings.NotchCode(7)
                    Me.onLeverMoved(3, -7)
                Case settings.NotchCode(6)
                    Me.onLeverMoved(3, -6)
                Case settings.NotchCode(5)
                    Me.onLeverMoved(3, -5)
                Case settings.NotchCode(4)
                    Me.onLeverMoved(3, -4)
                Case settings.NotchCode(3)
                    Me.onLeverMoved(3, -3)
                Case settings.NotchCode(2)
                    Me.onLeverMoved(3, -2)
                Case settings.NotchCode(1)
                    Me.onLeverMoved(3, -1)
                Case settings.NotchCode.Nutral
                    Me.onLeverMoved(3, 0)
                Case settings.NotchCode.Power(1)
                    Me.onLeverMoved(3, 1)
                Case settings.NotchCode.Power(2)
                    Me.onLeverMoved(3, 2)
                Case settings.NotchCode.Power(3)
                    Me.onLeverMoved(3, 3)
                Case settings.NotchCode.Power(4)
                    ' With P4ToP5 the P4 code reports 5, and P5disable below makes the P5 code
                    ' report 4, so with both set the two positions swap.
                    If settings.P4ToP5 Then
                        Me.onLeverMoved(3, 5)
                    Else
                        Me.onLeverMoved(3, 4)
                    End If
                Case settings.NotchCode.Power(5)
                    If settings.P5disable Then
                        Me.onLeverMoved(3, 4)
                    Else
                        Me.onLeverMoved(3, 5)
                    End If
            End Select


            ' The high four bits, kept in place, are the reverser code: &H35 / 16 = 3.3125, Int
            ' gives 3, and 3 * 16 = &H30.
            Dim ReverserCode As Byte = Int(buffer(1) / 16) * 16
            ' Only exact codes match here, unlike ConvertReverserCodeToRanges, which also accepts
            ' each code plus &H10.
            Select Case ReverserCode
                Case settings.NotchCode.Reverser(MasconKey.REVERSER_F)
                    Me.onLeverMoved(0, 1)
                Case settings.NotchCode.Reverser(MasconKey.REVERSER_N)
                    Me.onLeverMoved(0, 0)
                Case settings.NotchCode.Reverser(MasconKey.REVERSER_B)
                    Me.onLeverMoved(0, -1)
            End Select


            ' Padded to eight digits, so frame(n) is bit 7 - n: &H10 gives "00010000", and
            ' frame(3) is then bit 4.
            frame = Convert.ToString(buffer(2), 2).PadLeft(8, "0"c)
            ' Buttons are checked in a fixed order (bit 4, 3, 2, 1, then 5), and each branch
            ' returns after one event. If several bits change in one report only the first fires
            ' now; the others fire on later ticks, one per tick, if later reports still show them.
            If frame(3) = "1" And Not ButtonC_Pushed Then
                ' The setting value indexes both tables: ButtonC_setting = 4 raises KeyDown(-2,
                ' 0).
                Me.onKeyDown(axisTable(settings.ButtonC_setting), keyCodeTable(settings.ButtonC_setting))
                ButtonC_Pushed = True
                Return
            ElseIf frame(3) = "0" And ButtonC_Pushed Then
                Me.onKeyUp(axisTable(settings.ButtonC_setting), keyCodeTable(settings.ButtonC_setting))
                ButtonC_Pushed = False
                Return
            ElseIf frame(4) = "1" And Not ButtonA_WellPushed Then
                Me.onKeyDown(axisTable(settings.ButtonA_setting), keyCodeTable(settings.ButtonA_setting))
                ButtonA_WellPushed = True
                Return
            ElseIf frame(4) = "0" And ButtonA_WellPushed Then
                Me.onKeyUp(axisTable(settings.ButtonA_setting), keyCodeTable(settings.ButtonA_setting))
                ButtonA_WellPushed = False
                Return
            ElseIf frame(5) = "1" And Not ButtonA_Pushed Then
                ' Bit 2 uses the fixed pair (-1, 0) rather than a configured setting.
                Me.onKeyDown(-1, 0)
                ButtonA_Pushed = True
                Return
            ElseIf frame(5) = "0" And ButtonA_Pushed Then
                Me.onKeyUp(-1, 0)
                ButtonA_Pushed = False
                Return
            ElseIf frame(6) = "1" And Not ButtonD_Pushed Then
                Me.onKeyDown(axisTable(settings.ButtonD_setting), keyCodeTable(settings.ButtonD_setting))
                ButtonD_Pushed = True
                Return
            ElseIf frame(6) = "0" And ButtonD_Pushed Then
                Me.onKeyUp(axisTable(settings.ButtonD_setting), keyCodeTable(settings.ButtonD_setting))
                ButtonD_Pushed = False
                Return
            ElseIf frame(2) = "1" And Not Me.ButtonAts_Pushed Then
                Me.onKeyDown(axisTable(settings.AtsConfirm_setting), keyCodeTable(settings.AtsConfirm_setting))
                Me.ButtonAts_Pushed = True
                Return
            ElseIf frame(2) = "0" And Me.ButtonAts_Pushed Then
                Me.onKeyUp(axisTable(settings.AtsConfirm_setting), keyCodeTable(settings.AtsConfirm_setting))
                Me.ButtonAts_Pushed = False
                Return
            End If

        End If
        Return


    End Sub
    ''' <summary>
    ''' Runs Tick's notch and reverser decoding on a caller-supplied buffer and writes the call Tick
    ''' would make instead of raising it. Buttons are not decoded and no handle is used; the buffer
    ''' needs at least two bytes.
    ''' </summary>
    Public Sub DebugTick(ByVal buffer As Byte())

        If buffer(0) = Convert.ToInt32("54", 16) Then

            Dim NotchCode As Byte = buffer(1) Mod 16 'ノッチ検出
            Select Case NotchCode
                Case settings.NotchCode.EB
                    If settings.EBToB8 Then
                        Debug.WriteLine("onLeverMoved(3, -8)")
                    Else
                        Debug.WriteLine("onLeverMoved(3, -9)")
                    End If
                Case settings.NotchCode(8)
                    If settings.B8Skip Then
                        Debug.WriteLine(" onLeverMoved(3, -9)")
                    Else
                        Debug.WriteLine("onLeverMoved(3, -8)")
                    End If
                Case settings.NotchCode(7)
                    Debug.WriteLine("onLeverMoved(3, -7)")
                Case settings.NotchCode(6)
                    Debug.WriteLine("onLeverMoved(3, -6)")
                Case settings.NotchCode(5)
                    Debug.WriteLine("onLeverMoved(3, -5)")
                Case settings.NotchCode(4)
                    Debug.WriteLine("onLeverMoved(3, -4)")
                Case settings.NotchCode(3)
                    Debug.WriteLine("onLeverMoved(3, -3)")
                Case settings.NotchCode(2)
                    Debug.WriteLine("onLeverMoved(3, -2)")
                Case settings.NotchCode(1)
                    Debug.WriteLine("onLeverMoved(3, -1)")
                Case settings.NotchCode.Nutral
                    Debug.WriteLine("onLeverMoved(3, 0)")
                Case settings.NotchCode.Power(1)
                    Debug.WriteLine("onLeverMoved(3, 1)")
                Case settings.NotchCode.Power(2)
                    Debug.WriteLine("onLeverMoved(3, 2)")
                Case settings.NotchCode.Power(3)
                    Debug.WriteLine("onLeverMoved(3, 3)")
                Case settings.NotchCode.Power(4)
                    If settings.P4ToP5 Then
                        Debug.WriteLine(" onLeverMoved(3, 5)")
                    Else
                        Debug.WriteLine("onLeverMoved(3, 4)")
                    End If
                Case settings.NotchCode.Power(5)
                    If settings.P5disable Then
                        Debug.WriteLine("onLeverMoved(3, 4)")
                    Else
                        Debug.WriteLine("onLeverMoved(3, 5)")
                    End If
            End Select


            Dim ReverserCode As Byte = Int(buffer(1) / 16) * 16
            Select Case ReverserCode
                Case settings.NotchCode.Reverser(MasconKey.REVERSER_F)
                    Debug.WriteLine("onLeverMoved(0, 1)")
                Case settings.NotchCode.Reverser(MasconKey.REVERSER_N)
                    Debug.WriteLine("onLeverMoved(0, 0)")
                Case settings.NotchCode.Reverser(MasconKey.REVERSER_B)
                    Debug.WriteLine("onLeverMoved(0, -1)")
            End Select

        End If
        Return


    End Sub
    ''' <summary>
    ''' These three helpers are the only places the events are raised; handlers run synchronously,
    ''' so an exception in one propagates into Tick.
    ''' </summary>
    Private Sub onLeverMoved(ByVal axis As Integer, ByVal notch As Integer)
        RaiseEvent LeverMoved(Me, New InputEventArgs(axis, notch))
    End Sub

    Private Sub onKeyDown(ByVal axis As Integer, ByVal keycode As Integer)
        RaiseEvent KeyDown(Me, New InputEventArgs(axis, keycode))
    End Sub
    Private Sub onKeyUp(ByVal axis As Integer, ByVal keycode As Integer)
        RaiseEvent KeyUp(Me, New InputEventArgs(axis, keycode))
    End Sub

    ''' <summary>
    ''' Closes and then reopens the device; an exception escaping either call is shown in a message
    ''' box, and the trace below runs regardless. The trace writes every configured notch code in
    ''' hex: EB, B1 to B8, N, P1 to P5.
    ''' </summary>
    Public Sub Reconnection()
        Try
            Me.closeHandler()
            Me.openHandler()
        Catch x As Exception
            MessageBox.Show(x.Message, x.ToString())
        End Try

        DebugTrace.Add("Reconnection()", "EB " + Convert.ToString(settings.NotchCode.EB, 16))
        For notchnum As Integer = 1 To 8
            DebugTrace.Add("Reconnection()", "B" + notchnum.ToString + " " + Convert.ToString(settings.NotchCode(notchnum), 16))

        Next
        DebugTrace.Add("Reconnection()", "N " + Convert.ToString(settings.NotchCode.Nutral, 16))
        For notchnum As Integer = 1 To 5
            DebugTrace.Add("Reconnection()", "P" + notchnum.ToString + " " + Convert.ToString(settings.NotchCode.Power(notchnum), 16))

        Next

    End Sub

    Private Sub openHandler()
        Try
            ' The device must be opened first, because the pipe (interface 0, pipe 0) is opened on
            ' h; the resulting h0 is what Tick reads.
            h = Uusbd_Open()
            h0 = Uusbd_OpenPipe(h, 0, 0)
        Catch ex As Exception
            ' Abort disposes this object, which closes the handles. Retry calls openHandler
            ' recursively, one stack frame per retry. Ignore keeps whatever h and h0 now hold.
            Select Case MessageBox.Show(ex.Message + vbCrLf + "続行しますか?", "MtcControl: 例外" + ex.ToString() + "が発生しました。", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error)
                Case System.Windows.Forms.DialogResult.Abort
                    Me.Dispose()
                Case System.Windows.Forms.DialogResult.Retry
                    Me.openHandler()
                Case System.Windows.Forms.DialogResult.Ignore
            End Select
        End Try
    End Sub
    ''' <summary>
    ''' Returns a two-element array: vendor ID first, then product ID, from the descriptor of the
    ''' given handle.
    ''' </summary>
    Public Function checkUSB(ByVal husb As IntPtr) As UInt16()

        Dim DeviceDescriptor As Structures.USB_DEVICE_DESCRIPTOR
        Uusbd_GetDeviceDescriptor(husb, DeviceDescriptor)
        Debug.Print(DeviceDescriptor.idVendor.ToString() + " " + DeviceDescriptor.idProduct.ToString())
        Return {DeviceDescriptor.idVendor, DeviceDescriptor.idProduct}
    End Function
    Public Sub closeHandler()
        Try
            ' The pipe is closed before the device handle it was opened on.
            Uusbd_Close(h0)
            Uusbd_Close(h)
        Catch ex As Exception
            ' Retry calls closeHandler again on the same handles, Abort shows a further message
            ' box and returns, and Ignore leaves the handles as they are.
            Select Case MessageBox.Show(ex.Message + vbCrLf + "続行しますか?", "MtcInterface: 例外 " + ex.ToString() + " が発生しました。", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error)
                Case System.Windows.Forms.DialogResult.Abort

                    MessageBox.Show("例外が発生しましたため、BveTsを終了します。" + vbCrLf + "このプラグインを無効にしてBveを起動するには、例外発生時に[無視]を選択してください。", "MtcInterface: 例外 " + ex.ToString() + " が発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case System.Windows.Forms.DialogResult.Retry
                    Me.closeHandler()
                Case System.Windows.Forms.DialogResult.Ignore
            End Select
        End Try
    End Sub

    ''' <summary>
    ''' Looks up this process's parent ID through the WMI Win32_Process class, and throws
    ''' ApplicationException when the query returns no row.
    ''' </summary>
    Private Function GetParentProcessID() As Integer
        Dim id As Integer = Process.GetCurrentProcess.Id
        Dim wql As String = String.Format("SELECT ParentProcessId FROM Win32_Process WHERE ProcessId = {0}", id)
        Using wmis As New ManagementObjectSearcher("root\CIMV2", wql)
            Using enumerator As ManagementObjectCollection.ManagementObjectEnumerator =
                wmis.Get().GetEnumerator()
                If Not enumerator.MoveNext() Then
                    Throw New ApplicationException("親プロセスのID取得に失敗しました")
                End If
                Dim wmib As ManagementBaseObject = enumerator.Current
                Return CInt(wmib("ParentProcessID"))
            End Using
        End Using
    End Function

    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' closeHandler runs only on the first Dispose(True); later calls and Dispose(False) only
        ' set the flag.
        If Not Me.disposedValue Then
            If disposing Then
                Me.closeHandler()
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose (ByVal disposing As Boolean) に記述します。
        Dispose(True)
        ' Tells the garbage collector not to run a finalizer for this object, since Dispose has
        ' already done the cleanup.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
