' Keeps an in-memory debug trace as three parallel shared collections (time, subject, detail) that
' Add appends to together and also echoes to the debug output. DebugDataAsArray joins the entries
' into one string each for display. WriteDebugTrace first calls makebyte to encode every entry as
' UTF-16 text, then appends a header and that text to a file. Collection is 1-based, so each loop
' reads item index + 1.
Imports System.IO
''' <summary>
''' デバッグ用トレースクラス
''' </summary>
Public Class DebugTrace
    ''' <summary>デバッグ時間(デバッグトレース)</summary>
    Private Shared DebugTime As New Collection
    ''' <summary>デバッグ内容</summary>
    Private Shared DebugSubject As New Collection
    ''' <summary>デバッグ詳細</summary>
    Private Shared DebugDetail As New Collection
    ''' <summary>デバッグ内容２</summary>
    Private Shared debugnew As New Collection


    ''' <summary>デバッグデータ取得</summary>
    Public Shared ReadOnly Property DebugDataAsArray() As Array
        Get
            ' The upper bound Count - 1 gives exactly Count slots, so an empty trace yields a
            ' zero-length array.
            Dim tmp As Array = New Object(DebugTime.Count - 1) {}
            For index As Integer = 0 To DebugTime.Count - 1
                tmp(index) = DebugTime.Item(index + 1) & " " & DebugSubject.Item(index + 1) & " " & DebugDetail.Item(index + 1)
            Next
            Return tmp
        End Get
    End Property

    ''' <summary>デバッグデータ追加</summary>
    ''' <param name="Subject">デバッグ内容</param>
    ''' <param name="Detail">デバッグ詳細</param>
    Public Shared Sub Add(ByVal Subject As String, ByVal Detail As String)
        ' "HH" is the 24-hour clock, so 13:05:00 is stored as 13:05:00.
        DebugTime.Add(Now.ToString("HH:mm:ss"))
        ' All three collections must grow together so that one index refers to the same entry in
        ' each.
        DebugSubject.Add(Subject)
        DebugDetail.Add(Detail)
        Debug.WriteLine(Detail, "MtcInterface::Debug")
    End Sub

    ''' <summary>
    ''' デバッグトレースをファイルに書き出す(Unicode)
    ''' </summary>
    ''' <param name="FileName">出力ファイル</param>
    Public Shared Sub WriteDebugTrace(ByVal FileName As String)
        ' This must run first so that data holds every entry recorded so far.
        makebyte()

        Dim fstr As System.IO.FileStream

        ' Append mode and an uncleared trace mean each save repeats all earlier entries after a
        ' new header.
        fstr = System.IO.File.Open(FileName, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.Write)

        ' Encoding.GetBytes emits no byte order mark, so the file is bare UTF-16 LE.
        Dim header As Byte() = System.Text.Encoding.Unicode.GetBytes("MtcInterface Debug Log Saved in " & Now.ToString & vbCrLf)
        fstr.Write(header, 0, header.Length)

        If fstr.CanWrite Then
            For Each d As System.Byte In data
                fstr.WriteByte(d)
            Next
        End If

        fstr.Close()
    End Sub


    ''' <summary>バイト列作成</summary>
    Private Shared Sub makebyte()
        data = Nothing
        Dim st As New System.Text.StringBuilder
        For index As Integer = 0 To DebugDetail.Count - 1
            ' A line reads, for example, "[13:05:00 Subject]", then a tab, then the detail.
            st.AppendLine("[" & DebugTime.Item(index + 1) & " " & DebugSubject.Item(index + 1) & "]" & vbTab & DebugDetail.Item(index + 1))
        Next
        data = System.Text.Encoding.Unicode.GetBytes(st.ToString)
    End Sub

    Private Shared data As Byte()

End Class
