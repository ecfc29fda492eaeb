''' <summary>
''' Stand-in for FFXIMemory's Memory: reads another process's memory at one address through
''' /proc/&lt;id&gt;/mem. A read that fails throws.
''' </summary>
Public Class Memory

    Private ReadOnly _proc As Process
    Private ReadOnly _address As Integer

    Public Sub New(ByVal proc As Process, ByVal address As Integer)
        _proc = proc
        _address = address
    End Sub

    Public Function GetByteArray(ByVal count As Integer) As Byte()
        Return Read(_proc, _address, count)
    End Function

    Public Function GetInt16() As Short
        Return BitConverter.ToInt16(GetByteArray(2), 0)
    End Function

    Friend Shared Function Read(ByVal proc As Process, ByVal address As Long, ByVal count As Integer) As Byte()
        Using mem As New FileStream("/proc/" & proc.Id & "/mem", FileMode.Open, FileAccess.Read)
            mem.Seek(address, SeekOrigin.Begin)
            Dim data(count - 1) As Byte
            Dim done As Integer = 0
            While done < count
                Dim n As Integer = mem.Read(data, done, count - done)
                If n = 0 Then Throw New IOException("Cannot read " & count & " bytes at " & address)
                done += n
            End While
            Return data
        End Using
    End Function
End Class
