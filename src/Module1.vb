' Holds program-wide shared state: handles, connection and mode flags, the latest notch byte and
' text, settings, and key and axis tables.
Imports Mackoy
Module Module1

    Public h As IntPtr
    Public h0 As IntPtr
    Public reconnect As Boolean
    Public recentnotch As Byte
    Public doolm As Boolean
    Public rescuemode As Boolean
    Public notchdata As String
    Public settings As New SettingClass()
    Public olmopt(2) As Integer
    ''' <summary>
    ''' ボタン用キー、ノッチオーバーライドに関係
    ''' </summary>
    Public keyCodeTable() As String
    ''' <summary>
    ''' 軸用データ、ノッチオーバーライドに関係
    ''' </summary>
    Public axisTable() As String

End Module
