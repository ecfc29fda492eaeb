''' <summary>
''' Stand-in for FFXIMemory's MemLocs: finds the INVENTORY and EQUIPMENTINFO locations of a process.
''' Each readable region below 2 GiB is scanned for the name in ASCII and one zero byte; the location
''' is the address just after it. A name that is not found is left out of locs.
''' </summary>
Public Class MemLocs

    Public locs As New Dictionary(Of String, Integer)

    Public Sub New(ByVal proc As Process)
        For Each line As String In File.ReadAllLines("/proc/" & proc.Id & "/maps")
            Dim fields() As String = line.Split(" "c)
            Dim range() As String = fields(0).Split("-"c)
            Dim start As Long = Convert.ToInt64(range(0), 16)
            Dim finish As Long = Convert.ToInt64(range(1), 16)
            If fields(1).StartsWith("r") AndAlso finish <= &H80000000L Then
                Dim region() As Byte
                Try
                    region = Memory.Read(proc, start, CInt(finish - start))
                Catch ex As IOException
                    Continue For
                End Try
                For Each name As String In New String() {"INVENTORY", "EQUIPMENTINFO"}
                    If locs.ContainsKey(name) Then Continue For
                    Dim at As Integer = Find(region, Text.Encoding.ASCII.GetBytes(name & ChrW(0)))
                    If at >= 0 Then locs(name) = CInt(start + at + name.Length + 1)
                Next
            End If
        Next
    End Sub

    Private Shared Function Find(ByVal data() As Byte, ByVal marker() As Byte) As Integer
        For i As Integer = 0 To data.Length - marker.Length
            Dim j As Integer = 0
            While j < marker.Length AndAlso data(i + j) = marker(j)
                j += 1
            End While
            If j = marker.Length Then Return i
        Next
        Return -1
    End Function
End Class
