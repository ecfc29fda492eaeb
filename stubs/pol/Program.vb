''' <summary>
''' Stand-in for the game client, a host program that is not rebuilt here. Started with the path of
''' an inventory file, it holds the two blocks that LatentChecker reads in one block of memory below
''' 2 GiB, and writes them again from the file once a second. The file has one line an inventory
''' entry, "SLOT ITEMID POINTS" (slot 1 to 80), and one line "equip MAIN SUB" with two slot numbers.
''' </summary>
Module Program

    <DllImport("libc")>
    Private Function mmap(ByVal addr As IntPtr, ByVal length As IntPtr, ByVal prot As Integer, ByVal flags As Integer, ByVal fd As Integer, ByVal offset As IntPtr) As IntPtr
    End Function

    Sub Main(ByVal args() As String)
        ' PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS, at a low address hint.
        Dim block As IntPtr = mmap(New IntPtr(&H10000000), New IntPtr(4096), 3, &H22, -1, IntPtr.Zero)
        Do
            Dim data() As Byte = Layout(File.ReadAllLines(args(0)))
            Marshal.Copy(data, 0, block, data.Length)
            Thread.Sleep(1000)
        Loop
    End Sub

    ''' <summary>
    ''' "EQUIPMENTINFO" and a zero byte, then the equipment block with the main weapon's slot as an
    ''' Int16 at +4 and the sub weapon's at +12; then "INVENTORY" and a zero byte, 44 bytes, and 80
    ''' entries of 44 bytes with the UInt16 item id at +0 and the UInt16 points at +16.
    ''' </summary>
    Private Function Layout(ByVal lines() As String) As Byte()
        Dim equipMarker() As Byte = Encoding.ASCII.GetBytes("EQUIPMENTINFO" & ChrW(0))
        Dim inventoryMarker() As Byte = Encoding.ASCII.GetBytes("INVENTORY" & ChrW(0))
        Dim equip As Integer = equipMarker.Length
        Dim inventory As Integer = equip + 16 + inventoryMarker.Length + 44
        Dim data(inventory + 80 * 44 - 1) As Byte
        equipMarker.CopyTo(data, 0)
        inventoryMarker.CopyTo(data, equip + 16)
        For Each line As String In lines
            Dim fields() As String = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If fields.Length = 0 Then Continue For
            If fields(0) = "equip" Then
                BitConverter.GetBytes(Short.Parse(fields(1))).CopyTo(data, equip + 4)
                BitConverter.GetBytes(Short.Parse(fields(2))).CopyTo(data, equip + 12)
            Else
                Dim entry As Integer = inventory + (Integer.Parse(fields(0)) - 1) * 44
                BitConverter.GetBytes(UShort.Parse(fields(1))).CopyTo(data, entry)
                BitConverter.GetBytes(UShort.Parse(fields(2))).CopyTo(data, entry + 16)
            End If
        Next
        Return data
    End Function
End Module
