''' <summary>
''' 地上子試験用コントローラ設定クラス
'''     ノッチオフ：0x1F, マスコンBBは逆
''' </summary>
Public Class MasconKey
    ''' <summary>
    ''' New Byte(n) {} has n + 1 slots, so valid notches run from 0 to the count given, and CInt
    ''' throws on a non-numeric power count.
    ''' </summary>
    Public Sub New(ByVal BrakeNotchCount As Integer, ByVal PowerNotchCount As String)
        bcode = New Byte(BrakeNotchCount) {}
        pcode = New Byte(CInt(PowerNotchCount)) {}
    End Sub
    Private ebcode As Byte

    Public Property EB() As Byte
        Get
            Return ebcode
        End Get
        Set(ByVal value As Byte)
            ebcode = value
        End Set
    End Property


    Private bcode() As Byte
    ''' <summary>
    ''' As the default property, key(n) reads or writes brake notch n, and an index outside the
    ''' array throws.
    ''' </summary>
    Default Public Property Brake(ByVal notch As Integer) As Byte
        Get
            Return bcode(notch)
        End Get
        Set(ByVal value As Byte)
            bcode(notch) = value
        End Set
    End Property


    Private ncode As Byte

    Public Property Nutral() As Byte
        Get
            Return ncode
        End Get
        Set(ByVal value As Byte)
            ncode = value
        End Set
    End Property


    Private pcode() As Byte
    Public Property Power(ByVal notch As Integer) As Byte
        Get
            Return pcode(notch)
        End Get
        Set(ByVal value As Byte)
            pcode(notch) = value
        End Set
    End Property

    Public Shared REVERSER_F As Integer = 1
    Public Shared REVERSER_N As Integer = 2
    Public Shared REVERSER_B As Integer = 3

    ''' <summary>
    ''' Four slots (0–3), so the REVERSER constants 1–3 index directly.
    ''' </summary>
    Dim revcode(3) As Byte

    Public Property Reverser(ByVal position As Integer) As Byte
        Get
            Return revcode(position)
        End Get
        Set(ByVal value As Byte)
            revcode(position) = value
        End Set
    End Property
End Class
