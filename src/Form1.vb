' Finds running "pol" processes, reads a fixed 80-record inventory block from the chosen one, and
' lists each record whose item id appears in WeaponTable with its points and equipped state.
' GetProcess rebinds the process list and calls AttachProcess when not attached or when the
' attached client has exited. AttachProcess resolves addresses through MemLocs and then GetData
' reads the records into _weapons and the list view. xCheckPoints_Click later rereads only the
' points at each weapon's stored record offset, so it depends on GetData having run first.
' _isLoadingProc keeps the selection handler from attaching while the list is being rebound.
Imports FFXIMemory

Public Class Form1

    Private _pol As Process
    ''' <summary>
    ''' Address of the first record GetData reads; records are 44 bytes apart.
    ''' </summary>
    Private _base As Integer
    ''' <summary>
    ''' GetData reads two 16-bit values from this address, at +4 and +12, and treats them as 1-based
    ''' inventory slot numbers.
    ''' </summary>
    Private _equip As Integer
    Private _block As Byte()
    ''' <summary>
    ''' Rebuilt by GetData; xCheckPoints_Click updates the points in place using each entry's Index.
    ''' </summary>
    Private _weapons As List(Of weapons)
    ''' <summary>
    ''' _id, _slot, _name and _lvi are scratch values overwritten on every loop pass and carry no
    ''' state between calls.
    ''' </summary>
    Private _id As Integer
    Private _slot As Integer
    Private _name As String
    Private _lvi As ListViewItem
    Private _equipIds As List(Of Integer)
    Private _isAttached As Boolean
    ''' <summary>
    ''' True while GetProcess rebinds cboProcess, so selection changes raised by the rebinding do
    ''' not trigger a second attach.
    ''' </summary>
    Private _isLoadingProc As Boolean

    ''' <summary>
    ''' GetData compares each id with the first two bytes of every record; the name is only display
    ''' text.
    ''' </summary>
    Private WeaponTable() As WeaponData = New WeaponData() _
    {
        New WeaponData(17742, "Vorpal Sword"), New WeaponData(17743, "Wightslayer"), New WeaponData(17744, "Brave Blade"), _
        New WeaponData(17956, "Double Axe"), New WeaponData(18003, "Swordbreaker"), New WeaponData(18034, "Dancing Dagger"), _
        New WeaponData(18120, "Radiant Lance"), New WeaponData(18426, "Sasuke Katana"), New WeaponData(18443, "Windslicer"), _
        New WeaponData(18492, "Sturdy Axe "), New WeaponData(18589, "Mage's Staff"), New WeaponData(18590, "Scepter Staff"), _
        New WeaponData(18592, "Elder Staff"), New WeaponData(18719, "Killer Bow"), New WeaponData(18720, "Quicksilver"), _
        New WeaponData(18753, "Burning Fists"), New WeaponData(18754, "Inferno Claws"), New WeaponData(18851, "Werebuster"), _
        New WeaponData(18944, "Death Sickle"), New WeaponData(19102, "Main Gauche"), New WeaponData(16735, "Axe Of Trials"), New WeaponData(16793, "Scythe Of Trials"), _
        New WeaponData(16892, "Spear Of Trials"), New WeaponData(16952, "Sword Of Trials"), New WeaponData(17456, "Club Of Trials"), _
        New WeaponData(17507, "Knuckles Of Trials"), New WeaponData(17527, "Pole Of Trials"), New WeaponData(17616, "Dagger Of Trials"), _
        New WeaponData(17654, "Sapara Of Trials"), New WeaponData(17773, "Kodachi Of Trials"), New WeaponData(17815, "Tachi Of Trials"), _
        New WeaponData(17933, "Pick Of Trials"), New WeaponData(18144, "Bow Of Trials"), New WeaponData(18146, "Gun Of Trials"), _
        New WeaponData(17207, "Expunger"), New WeaponData(17275, "Coffinmaker"), New WeaponData(17451, "Morgenstern"), _
        New WeaponData(17509, "Destroyers"), New WeaponData(17589, "Thyrsusstab"), New WeaponData(17699, "Dissector"), _
        New WeaponData(17793, "Senjuinrikio"), New WeaponData(17827, "Michishiba-no-tsuyu"), New WeaponData(17944, "Retributor"), _
        New WeaponData(18005, "Heart Snatcher"), New WeaponData(18053, "Gravedigger"), New WeaponData(18097, "Gondo-shizunori"), _
        New WeaponData(18217, "Rampager"), New WeaponData(18378, "Subduer"), New WeaponData(16607, "Chaosbringer")
    }
    Public Structure WeaponData
        Dim id As UInt16
        Dim name As String

        Sub New(ByVal _id As UInt16, ByVal _name As String)
            id = _id
            name = _name
        End Sub
    End Structure
    ''' <summary>
    ''' One matched record; Index is the record's byte offset inside _block, so points can be reread
    ''' without scanning for ids again.
    ''' </summary>
    Private Class weapons

        Sub New(ByVal id As Integer, ByVal index As Integer, ByVal wspoints As Integer, ByVal name As String, ByVal equipped As Boolean)
            _id = id
            _index = index
            _wsPoints = wspoints
            _name = name
            _equipped = equipped
        End Sub

        Private _name As String
        Public Property Name As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property

        Private _id As Integer
        Public Property ID As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        Private _index As Integer
        Public Property Index As Integer
            Get
                Return _index
            End Get
            Set(ByVal value As Integer)
                _index = value
            End Set
        End Property
        Private _wsPoints As Integer
        Public Property WSPoints As Integer
            Get
                Return _wsPoints
            End Get
            Set(ByVal value As Integer)
                _wsPoints = value
            End Set
        End Property

        Private _equipped As Boolean
        Public Property Equipped As Boolean
            Get
                Return _equipped
            End Get
            Set(ByVal value As Boolean)
                _equipped = value
            End Set
        End Property

    End Class

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialize()

    End Sub

    ''' <summary>
    ''' The timer starts after the first attach attempt, so ticks cannot run before the first
    ''' process scan.
    ''' </summary>
    Private Sub Initialize()
        GetProcess()
        If cboProcess.Items.Count > 0 Then
            AttachProcess(CInt(cboProcess.SelectedValue))
        End If
        MonitorTimer.Start()
    End Sub

    Private Sub GetProcess()
        Try
            _isLoadingProc = True
            cboProcess.BeginUpdate()
            Dim polProcs() As Process = Process.GetProcessesByName("pol")
            ' Saved before rebinding so the old Process objects are disposed only after the combo
            ' no longer points at them.
            Dim oldProcs() As Process = TryCast(cboProcess.DataSource, Process())
            cboProcess.DisplayMember = "MainWindowTitle"
            cboProcess.ValueMember = "ID"
            cboProcess.DataSource = polProcs
            If oldProcs IsNot Nothing Then Array.ForEach(oldProcs, Sub(p) p.Dispose())
            ' Keeps the selection on the attached client while it runs; otherwise the newly bound
            ' list decides the selection.
            If _pol IsNot Nothing AndAlso Not _pol.HasExited Then
                cboProcess.SelectedValue = _pol.Id
            End If
            cboProcess.EndUpdate()
            ' Attaching only when not yet attached, or when the attached client has exited, stops the
            ' once-a-second tick from rebuilding memory locations each time.
            If _isAttached = False OrElse _pol.HasExited Then
                AttachProcess(CInt(cboProcess.SelectedValue))
            End If


        Catch ex As Exception

        Finally
            ' Runs in every case, so a failure cannot leave selection handling turned off.
            _isLoadingProc = False
        End Try
    End Sub

    Private Sub AttachProcess(ByVal ProcessID As Integer)
        Try
            ' Throws for an id with no running process; the handler below then marks the form as
            ' detached.
            _pol = Process.GetProcessById(ProcessID)

            If _pol IsNot Nothing Then
                Dim m As MemLocs = New MemLocs(_pol)

                _equip = CInt(m.locs("EQUIPMENTINFO"))

                ' Adding 44 skips one record, so an INVENTORY value of 1000 makes the first record
                ' read start at 1044.
                _base = CInt(m.locs("INVENTORY") + 44)
                _weapons = New List(Of weapons)
                _equipIds = New List(Of Integer)
                GetData()
                ' Set only after GetData finishes, so any failure before this line leaves the form
                ' detached and GetProcess tries again.
                _isAttached = True
            End If
        Catch ex As Exception
            _isAttached = False
        End Try
    End Sub


    Private Sub xRefreshData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xRefreshData.Click
        AttachProcess(CInt(cboProcess.SelectedValue))


    End Sub

    Private Sub GetData()
        ' 80 records of 44 bytes each is 3520 bytes, the same length xCheckPoints_Click reads.
        _block = (New Memory(_pol, _base)).GetByteArray(80 * 44)

        If _equipIds Is Nothing Then
            _equipIds = New List(Of Integer)
        End If
        _equipIds.Clear()
        _equipIds.Add((New Memory(_pol, _equip + 4).GetInt16))
        _equipIds.Add((New Memory(_pol, _equip + 12).GetInt16))

        If _weapons Is Nothing Then
            _weapons = New List(Of weapons)
        End If


        _weapons.Clear()
        For x As Integer = 0 To 79
            ' Record x starts at byte x * 44; for example, record 5 starts at byte 220.
            _id = BitConverter.ToUInt16(_block, x * 44)
            ' The loop does not stop at a match, so each table entry with this id adds its own
            ' list entry.
            For Each entry As WeaponData In WeaponTable
                If entry.id = _id Then
                    _name = entry.name

                    ' Slots are 1-based: record 5 is slot 6, and it is marked equipped if either
                    ' equipment value equals 6.
                    _slot = x + 1

                    If _equipIds.Contains(_slot) Then
                        ' Points are the 16-bit value 16 bytes into the record, which is bytes 236
                        ' and 237 for record 5.
                        _weapons.Add(New weapons(_id, x * 44, BitConverter.ToUInt16(_block, x * 44 + 16), _name, True))
                    Else
                        _weapons.Add(New weapons(_id, x * 44, BitConverter.ToUInt16(_block, x * 44 + 16), _name, False))
                    End If

                End If
            Next

        Next

        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        For Each w As weapons In _weapons
            _lvi = ListView1.Items.Add(w.Name)
            _lvi.SubItems.Add(CStr(w.WSPoints))
            _lvi.SubItems.Add(CStr(w.Equipped))

        Next
        ListView1.EndUpdate()

    End Sub

    Private Sub xCheckPoints_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xCheckPoints.Click
        ' _weapons and the addresses exist only after a successful attach.
        If _isAttached = False Then Return
        _block = (New Memory(_pol, _base)).GetByteArray(3520)
        ' Each entry reuses the offset saved by GetData, so an item moved since then is read at
        ' its old place, and the equipped flag is not refreshed.
        For Each w As weapons In _weapons
            w.WSPoints = BitConverter.ToUInt16(_block, w.Index + 16)
        Next

        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        For Each w As weapons In _weapons
            _lvi = ListView1.Items.Add(w.Name)
            _lvi.SubItems.Add(CStr(w.WSPoints))
            _lvi.SubItems.Add(CStr(w.Equipped))

        Next
        ListView1.EndUpdate()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Each tick refreshes the process list; a full attach happens only when GetProcess finds one
    ''' is needed.
    ''' </summary>
    Private Sub MonitorTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MonitorTimer.Tick
        GetProcess()
    End Sub

    Private Sub cboProcess_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProcess.SelectedIndexChanged
        ' Only a user's change of selection reattaches and reloads the data.
        If _isLoadingProc = False Then
            AttachProcess(CInt(cboProcess.SelectedValue))

        End If
    End Sub

    Private Sub xHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xHelp.Click
        Dim help As New HelpForm
        help.Show()
    End Sub
End Class
