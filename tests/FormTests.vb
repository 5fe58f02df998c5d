<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the form 出席データ読込 as a person would: shown, with its buttons clicked, against a
''' fresh card reader and an empty log. A timer on the test's thread closes each message box the
''' form opens and keeps its text.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ' Module1.fileName with this system's separator: Mono's MONO_IOMAP maps the backslash when a
    ' file is opened, not in File.Exists or File.Delete.
    Private Shared ReadOnly LogPath As String = fileName.Replace("\"c, Path.DirectorySeparatorChar)
    ''' <summary>
    ''' A fresh form is shown for each test, since xUnit builds this class once per Fact; Dispose
    ''' disposes it again.
    ''' </summary>
    Private ReadOnly desk As 出席データ読込
    Private ReadOnly messages As New List(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks on this thread's message loop, so it still fires while a message
    ''' box the form opened runs its own loop here; that is how each box gets closed.
    ''' </summary>
    Private WithEvents closer As New Timer With {.Interval = 50}

    Public Sub New()
        ' CardReader state outlasts the port's Close and Open, and module fields outlive a test
        ' instance, so both are put back here to keep one test from seeing another's baud rate,
        ' cards or counts.
        CardReader.Reader = New CardReader()
        rfidcnt = 0
        rfiddatasv = ""
        ' File.Delete does not throw when the file is absent, so the log starts missing and
        ' Records returns none.
        File.Delete(LogPath)
        desk = New 出席データ読込()
        desk.Show()
        closer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closer.Stop()
        ' The form's timer is stopped before Dispose, so no further tick of it runs for a test
        ' that started the reader.
        desk.Timer1.Enabled = False
        desk.Dispose()
    End Sub

    Private Sub closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles closer.Tick
        ' The list is copied first because closing a box changes Application.OpenForms; every open
        ' form other than the form under test counts as a message box, and its text is read from
        ' its non-public msgbox_text field.
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(open) open IsNot desk).ToList()
            messages.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
            box.Close()
        Next
    End Sub

    ''' <summary>
    ''' The log's records; each ends with an empty line, which is left out.
    ''' </summary>
    Private Function Records() As String()
        If Not File.Exists(LogPath) Then Return {}
        Return File.ReadAllLines(LogPath).Where(Function(line) line <> "").ToArray()
    End Function

    Private Function Shown() As String()
        Return {desk.resvdata1.Text, desk.resvdata2.Text, desk.resvdata3.Text, desk.resvdata4.Text, desk.resvdata5.Text}
    End Function

    <Fact>
    Public Sub LoadFillsSubjectsFromKamoku()
        ' The subject list must hold kamoku.txt's lines in file order.
        Assert.Equal(File.ReadAllLines("My Documents\kamoku.txt"), desk.fkamoku.Items.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub AddLogsShowsAndEmptiesTheNumber()
        ' Full-width letters and digits come out as ASCII capitals, so this gives AB123456; the
        ' record is 14 digits, subject 0, an empty quoted field, then the number.
        desk.Gno.Text = "ａｂ１２３４５６"
        desk.Button1.PerformClick()
        Assert.Matches("^\d{14},0,'',AB123456$", Records().Single())
        Assert.Equal("AB123456", desk.resvdata1.Text)
        Assert.Equal("", desk.Gno.Text)

        ' Seven characters are refused: one message and no new record.
        desk.Gno.Text = "AB12345"
        desk.Button1.PerformClick()
        Assert.Single(Records())
        Assert.Equal({"学籍番号８桁を入力してください"}, messages)
    End Sub

    <Fact>
    Public Sub AddNormalisesEachCharacterOrRejectsTheEntry()
        ' The second subject is logged with code 20.
        desk.fkamoku.SelectedIndex = 1
        desk.Gno.Text = "１２ＡＢab3Z"
        desk.Button1.PerformClick()
        Assert.Matches("^\d{14},20,'',12ABAB3Z$", Records().Single())

        ' A character with no ASCII form rejects the whole entry and leaves the text box as typed.
        desk.Gno.Text = "1234567-"
        desk.Button1.PerformClick()
        Assert.Equal("1234567-", desk.Gno.Text)
        Assert.Equal({"もう一度入力してください"}, messages)

        ' An empty entry adds neither a record nor a message.
        desk.Gno.Text = ""
        desk.Button1.PerformClick()
        Assert.Single(Records())
        Assert.Single(messages)
    End Sub

    <Fact>
    Public Sub ListScrollsUpAfterFiveAndSkipsARepeat()
        ' After five entries each new one pushes the oldest off resvdata1, so 00000001 is gone;
        ' the repeated 00000006 is still logged, giving 7 records, but is not listed twice.
        For Each number As String In {"00000001", "00000002", "00000003", "00000004", "00000005", "00000006"}
            desk.Gno.Text = number
            desk.Button1.PerformClick()
        Next
        desk.Gno.Text = "00000006"
        desk.Button1.PerformClick()
        Assert.Equal({"00000002", "00000003", "00000004", "00000005", "00000006"}, Shown())
        Assert.Equal(7, Records().Length)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheLog()
        ' Clearing works with no log present and leaves an empty file.
        desk.bdatacl.PerformClick()
        Assert.Equal("", File.ReadAllText(LogPath))

        For Each number As String In {"AB123456", "CD654321"}
            desk.Gno.Text = number
            desk.Button1.PerformClick()
        Next
        Assert.Equal(2, Records().Length)
        desk.bdatacl.PerformClick()
        Assert.Equal("", File.ReadAllText(LogPath))
    End Sub

    <Fact>
    Public Sub EndStopsTheTimerClosesThePortAndTheForm()
        desk.SerialPort1.Open()
        desk.SerialPort1.RtsEnable = True
        desk.Timer1.Enabled = True
        desk.Bend.PerformClick()
        Assert.False(desk.Timer1.Enabled)
        Assert.False(desk.SerialPort1.RtsEnable)
        Assert.False(desk.SerialPort1.IsOpen)
        Assert.Equal({"お疲れ様。終了します"}, messages)
        Assert.True(desk.IsDisposed)
    End Sub

    <Fact>
    Public Sub StartFailsAt38400ThenConfiguresTheReaderAt9600()
        ' The reader is at 9600, so the first click's poll gets no answer; the form then sends the
        ' settings command at 9600, which moves the reader to 38400, and the second click succeeds
        ' with Timer1 on.
        desk.Bstart.PerformClick()
        Assert.StartsWith("RW_Polingエラー", desk.resvdata1.Text)
        Assert.Equal("9600に変更", desk.resvdata2.Text)
        Assert.False(desk.Timer1.Enabled)

        desk.Bstart.PerformClick()
        Assert.Equal("38400に変更", desk.resvdata3.Text)
        Assert.Equal(38400, desk.SerialPort1.BaudRate)
        Assert.True(desk.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub CardHeldToTheReaderIsLoggedOnce()
        desk.Bstart.PerformClick()
        desk.Bstart.PerformClick()
        ' Block characters 3 to 12 are logged; the card leaves the field once its block is read,
        ' so a further poll logs nothing.
        CardReader.Reader.Hold("XXAB123456CDEFGH")
        Dim giveUp As Date = Now.AddSeconds(10)
        ' Replies come in on pool threads through DataReceived, so events are pumped here for up
        ' to 10 s.
        Do While Records().Length = 0 AndAlso Now < giveUp
            Application.DoEvents()
        Loop
        Assert.Matches("^\d{14},0,'',AB123456CD$", Records().Single())
        Assert.Equal("AB123456CD", desk.resvdata4.Text)

        desk.ctimer()
        Assert.Single(Records())
    End Sub

    <Fact>
    Public Sub PollGivesWayWhenTheReaderStopsAnswering()
        desk.Bstart.PerformClick()
        desk.Bstart.PerformClick()
        ' The reader answers no request at the port's new rate until, 10 s on, the rate is put back.
        desk.SerialPort1.BaudRate = 9600
        ' The reader stays at 38400 while the port is at 9600, so every frame goes unanswered; the
        ' poll must return within 5 s, well before the rate is restored.
        Dim putBack As New Threading.Timer(Sub(state) desk.SerialPort1.BaudRate = 38400, Nothing, 10000, Threading.Timeout.Infinite)
        Dim started As Date = Now
        desk.ctimer()
        Assert.True(Now < started.AddSeconds(5))
    End Sub

End Class
