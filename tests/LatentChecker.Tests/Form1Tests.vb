''' <summary>
''' One test a job of shared/JOBS.md, each through the real Form1 and the stand-in client of
''' stubs/pol. They stand in one class so that they run one at a time: every running "pol" is seen by
''' every Form1.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly _clients As New List(Of Integer)
    Private _form As Form1

    Public Sub New()
        Directory.CreateDirectory(_folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _form IsNot Nothing Then _form.Dispose()
        For Each id As Integer In _clients.ToArray()
            StopClient(id)
        Next
        Directory.Delete(_folder, True)
    End Sub

    Private Sub StopClient(ByVal id As Integer)
        Process.GetProcessById(id).Kill()
        ' A killed client stays a zombie named pol until this machine's init reaps it, and the
        ' next test's Form1 would see it.
        SpinWait.SpinUntil(Function() Not Directory.Exists("/proc/" & id), 30000)
        _clients.Remove(id)
    End Sub

    ''' <summary>
    ''' Writes the inventory file and starts a stand-in client on it with stubs/pol/pol.sh, as the
    ''' README does; returns the id that it prints.
    ''' </summary>
    Private Function StartClient(ByVal name As String, ByVal ParamArray lines() As String) As Integer
        File.WriteAllLines(Path.Combine(_folder, name), lines)
        Dim script As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/pol/pol.sh")
        Dim start As New ProcessStartInfo("bash", """" & script & """ """ & Path.Combine(_folder, name) & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        Using sh As Process = Process.Start(start)
            Dim id As Integer = CInt(sh.StandardOutput.ReadToEnd())
            sh.WaitForExit()
            _clients.Add(id)
            Return id
        End Using
    End Function

    Private Sub ShowForm()
        _form = New Form1
        _form.Show()
    End Sub

    ''' <summary>
    ''' Pumps the form's messages, doing the action each time, until the condition holds or the
    ''' seconds pass.
    ''' </summary>
    Private Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal action As Action = Nothing, Optional ByVal seconds As Double = 15) As Boolean
        Dim timeout As Date = Date.Now.AddSeconds(seconds)
        While Not condition() AndAlso Date.Now < timeout
            If action IsNot Nothing Then action()
            Application.DoEvents()
            Thread.Sleep(50)
        End While
        Return condition()
    End Function

    Private Function Rows() As String()
        Return _form.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text & "|" & i.SubItems(1).Text & "|" & i.SubItems(2).Text).ToArray()
    End Function

    <Fact>
    Public Sub StartListsTheWeaponsWithPointsAndEquipped()
        ' Slot 2 holds an id that is no weapon; slots are 1-based, so slot 1 is the main weapon;
        ' slot 80 is the last entry read.
        StartClient("a.txt", "1 17742 120", "2 4096 50", "3 18851 45", "80 16952 300", "equip 1 3")
        ShowForm()
        Assert.True(WaitFor(Function() Rows().Length > 0))
        Assert.Equal({"Vorpal Sword|120|True", "Werebuster|45|True", "Sword Of Trials|300|False"}, Rows())
    End Sub

    <Fact>
    Public Sub ChoosingAClientListsItsWeapons()
        ' A 0 slot equips nothing, not the entry at slot 1.
        Dim a As Integer = StartClient("a.txt", "2 17742 120", "equip 2 0")
        Dim b As Integer = StartClient("b.txt", "1 18120 55", "2 17207 66", "equip 0 2")
        Dim listed As New Dictionary(Of Integer, String()) From {
            {a, {"Vorpal Sword|120|True"}},
            {b, {"Radiant Lance|55|False", "Expunger|66|True"}}}
        ShowForm()
        Assert.True(WaitFor(Function() _form.cboProcess.Items.Count = 2 AndAlso Rows().Length > 0))
        Dim first As Integer = CInt(_form.cboProcess.SelectedValue)
        For Each chosen As Integer In {If(first = a, b, a), first}
            _form.cboProcess.SelectedValue = chosen
            Assert.Equal(listed(chosen), Rows())
        Next
    End Sub

    <Fact>
    Public Sub TheTimerAttachesAClientStartedAfterTheForm()
        ShowForm()
        ' With no client the list stays empty and nothing throws while the timer keeps trying.
        WaitFor(Function() False, seconds:=2)
        Assert.Empty(Rows())
        Dim a As Integer = StartClient("a.txt", "1 17742 120", "equip 0 0")
        Assert.True(WaitFor(Function() Rows().Length > 0))
        Assert.Equal({"Vorpal Sword|120|False"}, Rows())
        ' When that client exits, the next one started is attached in its place.
        StopClient(a)
        StartClient("b.txt", "1 18120 55", "equip 0 0")
        Assert.True(WaitFor(Function() Rows()(0) = "Radiant Lance|55|False"))
    End Sub

    <Fact>
    Public Sub ReloadWeaponsListsAnAddedWeapon()
        ShowForm()
        ' With no client, Reload Weapons fails to attach and reads nothing.
        _form.xRefreshData.PerformClick()
        StartClient("a.txt", "1 17742 120", "equip 0 0")
        Assert.True(WaitFor(Function() Rows().Length > 0))
        File.AppendAllLines(Path.Combine(_folder, "a.txt"), {"5 18944 9"})
        Assert.True(WaitFor(Function() Rows().Length = 2, AddressOf _form.xRefreshData.PerformClick))
        Assert.Equal({"Vorpal Sword|120|False", "Death Sickle|9|False"}, Rows())
    End Sub

    <Fact>
    Public Sub CheckPointsRereadsThePointsOfTheListedWeaponsOnly()
        ShowForm()
        ' Before any attach, Check Points has nothing to reread.
        _form.xCheckPoints.PerformClick()
        StartClient("a.txt", "1 17742 120", "equip 0 0")
        Assert.True(WaitFor(Function() Rows().Length > 0))
        File.WriteAllLines(Path.Combine(_folder, "a.txt"), {"1 17742 121", "5 18944 9", "equip 0 0"})
        Assert.True(WaitFor(Function() Rows()(0) = "Vorpal Sword|121|False", AddressOf _form.xCheckPoints.PerformClick))
        Assert.Equal({"Vorpal Sword|121|False"}, Rows())
    End Sub

    <Fact>
    Public Sub HelpOpensTheHelpText()
        ShowForm()
        _form.xHelp.PerformClick()
        Dim help As HelpForm = Application.OpenForms.OfType(Of HelpForm)().Single()
        Dim text As String = help.Label1.Text
        help.Dispose()
        Assert.Contains("Check Points", text)
    End Sub
End Class
