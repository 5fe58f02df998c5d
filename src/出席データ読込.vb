' Records class attendance from cards read by a card reader on COM1, and from student numbers
' typed by hand. Bstart_Click polls the reader, turns its RF on and changes its settings, then
' reopens the port at 38400 baud and starts Timer1, whose ticks run ctimer to request,
' anticollide, select and read a card and append a timestamped record to the log. Each command is
' built, written after bReceivedData is reset to "R", and awaited by cReceve_kaku, which watches
' Rjyokyo, set to 9 by the DataReceived handler once the reply is whole; cStatus then parses the
' reply into RRespons, RStatus and card fields.
Imports System.IO
Public Class 出席データ読込
    ''' <summary>
    ''' The form's own character tables, filled in Load and matched by Button1_Click; inside the
    ''' form they shadow the same-named module fields, and index 0 is left unused.
    ''' </summary>
    Public tbls(10) As String
    Public tblsk(10) As String
    Public tblms(26) As String
    Public tblmr(26) As String
    Public tblmks(26) As String
    Public tblmkr(26) As String

    ''' <summary>
    ''' PrintData is called through this delegate with Invoke or BeginInvoke so that controls are
    ''' updated on the form's thread.
    ''' </summary>
    Public Delegate Sub DataDelegate(ByVal sdata As String)

    ''' <summary>
    ''' Keeps the five most recent distinct entries in resvdata1 to resvdata5: the first five fill
    ''' the boxes in order, and from the sixth on each box takes the next one's text so the newest
    ''' is last. Only a repeat of the immediately previous entry is skipped, and TextBox1 turns
    ''' green either way.
    ''' </summary>
    Private Sub PrintData(ByVal sdata As String)
        If sdata <> rfiddatasv Then
            rfidcnt = rfidcnt + 1
            If rfidcnt = 1 Then
                resvdata1.Text = sdata
            ElseIf rfidcnt = 2 Then
                resvdata2.Text = sdata
            ElseIf rfidcnt = 3 Then
                resvdata3.Text = sdata
            ElseIf rfidcnt = 4 Then
                resvdata4.Text = sdata
            ElseIf rfidcnt = 5 Then
                resvdata5.Text = sdata
            Else
                resvdata1.Text = resvdata2.Text
                resvdata2.Text = resvdata3.Text
                resvdata3.Text = resvdata4.Text
                resvdata4.Text = resvdata5.Text
                resvdata5.Text = sdata
            End If
            rfiddatasv = sdata
        End If
        TextBox1.BackColor = Color.Green
    End Sub

    ''' <summary>
    ''' Runs on the serial port's own thread, so it reaches the form only through BeginInvoke. Each
    ''' byte is appended as a decimal after a comma, e.g. bytes 0x10 and 0x32 add ",16,50", after
    ''' the "R" a sender put at the front.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        Dim receivedData As Byte
        Dim mydelegate As New DataDelegate(AddressOf PrintData)
        ' Rjyokyo is 1 while bytes are being drained and 9 once the reply is whole. cReceve_kaku
        ' treats 9 as the reply having arrived.
        Rjyokyo = 1
        If Not SerialPort1.IsOpen Then Return
        If Not SerialPort1.RtsEnable Then
            Exit Sub
        End If
        While (SerialPort1.BytesToRead <> 0)
            Try
                If Not SerialPort1.RtsEnable Then
                    Exit While
                End If
                receivedData = CByte(SerialPort1.ReadByte())
                bReceivedData = bReceivedData & "," & receivedData
            Catch ex As Exception
                If Not SerialPort1.RtsEnable Then
                    Exit While
                End If
                BeginInvoke(mydelegate, ("received error " & bReceivedData))
            End Try
        End While
        ' A reply may come in several events. It is whole once it holds its four header bytes, the
        ' data length that bytes 3 and 4 give, and the checksum.
        Dim seg() As String = Split(bReceivedData, ",")
        ' For example, if the third and fourth received bytes are 0 and 2, seg needs at least 8
        ' entries: the "R", four header bytes, two data bytes and the checksum. The seg.Length > 4
        ' test lets seg(3) and seg(4) be read without going past the array.
        If seg.Length > 4 AndAlso seg.Length > 5 + Val(seg(3)) * 256 + Val(seg(4)) Then
            Rjyokyo = 9
        End If

    End Sub
    ''' <summary>
    ''' Opens COM1 at the port's current baud rate and brings the reader up. A polling answer of
    ''' "032" goes on to RF on and then settings, "048" straight to settings; any other answer or a
    ''' timeout reopens the port at 9600 and shows the start button again, so the next click polls
    ''' at 9600.
    ''' </summary>
    Private Sub Bstart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bstart.Click
        Dim mydelegate As New DataDelegate(AddressOf PrintData)

        Try

            If SerialPort1.IsOpen Then

                TextBox1.BackColor = Color.Red
                SerialPort1.Close()
            End If

            SerialPort1.PortName = "COM1"
            SerialPort1.Open()

        Catch ex As Exception

            MessageBox.Show("オープンエラー")
            TextBox1.BackColor = Color.Red
            Exit Sub
        End Try
        SerialPort1.RtsEnable = True
        Bstart.Visible = False
        Bend.Visible = True
        TextBox1.BackColor = Color.Yellow

        Rjyokyo = 0

        cRW_Poling()
        If Rjyokyo = 9 Then
            ' RRespons and RStatus are decimal byte values run together: reply bytes 16 and 22
            ' give "1616", status bytes 0 and 32 give "032".
            If RRespons = "1616" Then
                If RStatus = "032" Then
                    GoTo Lrf_on
                ElseIf RStatus = "048" Then
                    GoTo Lset_start
                End If
            End If
        End If
        Invoke(mydelegate, ("RW_Polingエラー" & bReceivedData & " " & Rjyokyo))
        SerialPort1.Close()
        SerialPort1.BaudRate = 9600
        SerialPort1.Open()
        SerialPort1.RtsEnable = True

        Bstart.Visible = True
        Bend.Visible = True
        Invoke(mydelegate, ("9600に変更"))
        Exit Sub

' Any reply but "1620"/"00" shows the error and the start button again, so the next click tries
' anew. On success control falls straight into Lset_start.
Lrf_on:
        While True
            Rjyokyo = 0
            cRF_On()
            If Rjyokyo = 9 Then
                If RRespons = "1620" Then
                    If RStatus = "00" Then
                        Exit While
                    End If
                End If
            End If
            Invoke(mydelegate, ("RF_ONエラー " & bReceivedData & " " & Rjyokyo))
            Bstart.Visible = True
            Bend.Visible = True
            Exit Sub
        End While

' Likewise the settings must be answered "1617"/"00".
Lset_start:
        While True
            Rjyokyo = 0
            cChg_Seting()
            If Rjyokyo = 9 Then
                If RRespons = "1617" Then
                    If RStatus = "00" Then
                        Exit While
                    End If
                End If
            End If
            Invoke(mydelegate, ("CHG_SETINGエラー " & bReceivedData & " " & Rjyokyo))
            Bstart.Visible = True
            Bend.Visible = True
            Exit Sub
        End While

        ' The settings were accepted, so the port is reopened at 38400 and Timer1 started;
        ' timer1sw = 1 lets its ticks run ctimer.
        Invoke(mydelegate, ("38400に変更"))
        SerialPort1.Close()

        SerialPort1.BaudRate = 38400
        SerialPort1.Open()
        SerialPort1.RtsEnable = True
        Timer1.Enabled = True
        timer1sw = 1
    End Sub

    ''' <summary>
    ''' Starts a poll only while timer1sw is 1; ctimer clears it on entry and sets it again on
    ''' return. The two picture boxes then swap, so they alternate once per completed tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If timer1sw = 1 Then
            ctimer()

            If PictureBox1.Visible Then
                PictureBox1.Visible = False
                PictureBox2.Visible = True
            Else
                PictureBox1.Visible = True
                PictureBox2.Visible = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears RtsEnable before closing so a running DataReceived handler stops draining; On Error
    ''' sends any failure while stopping straight to the farewell message and Me.Close.
    ''' </summary>
    Private Sub Bend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bend.Click

        On Error GoTo L0
        Timer1.Enabled = False
        SerialPort1.RtsEnable = False
        If SerialPort1.IsOpen = True Then
            SerialPort1.Close()
        End If
L0:
        MessageBox.Show("お疲れ様。終了します")
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shows the first comma-separated field of log lines in message boxes, reading the file as
    ''' Shift_JIS. With pint 99999 it skips the first line and shows every later one; otherwise pint
    ''' is a byte offset and only the line starting there is shown.
    ''' </summary>
    Private Sub read_data(ByVal pint As Long)
        Dim encoding As System.Text.Encoding
        Dim fstrm As New FileStream(fileName, FileMode.Open, FileAccess.Read)


        encoding = System.Text.Encoding.GetEncoding("shift_jis")
        ' FileStreamオブジェクトを渡し、StreamReaderオブジェクトを生成する
        Dim sr As New StreamReader(fstrm, encoding)
        Dim seg() As String
        Try
            If pint = 99999 Then


                seg = sr.ReadLine().Split(","c)

                Dim endOfFile As Boolean = False
                While Not endOfFile

                    Try
                        ' At end of file ReadLine returns Nothing and Split throws, which is how
                        ' this loop stops; on an empty file the first ReadLine above throws
                        ' instead, and Finally closes the stream before the exception leaves.
                        seg = sr.ReadLine().Split(","c)
                        MessageBox.Show(seg(0))
                    Catch ex As Exception
                        endOfFile = True
                    End Try
                End While
            Else
                fstrm.Position = pint
                seg = sr.ReadLine().Split(","c)
                MessageBox.Show(seg(0))
            End If
        Finally
            fstrm.Close()
        End Try


    End Sub

    Private Sub bdatacl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bdatacl.Click
        Dim fstrm As FileStream
        ' Create empties the log, or makes an empty one where there is none yet.
        fstrm = New FileStream(fileName, FileMode.Create, FileAccess.Write)
        fstrm.Close()
    End Sub
    ''' <summary>
    ''' Each sender below follows one pattern: reset bReceivedData to "R" so DataReceived appends
    ''' this reply after the marker cStatus requires, write, then wait in cReceve_kaku. A write
    ''' error turns TextBox1 red and skips the wait, normally leaving Rjyokyo at the 0 its caller
    ''' set, so the caller treats it as a failure.
    ''' </summary>
    Private Sub cRW_Poling()
        ' Gives the bytes 00 10 00 00 plus their XOR checksum 0x10, five bytes in all.
        cSendData_set("00100000", 4)
        bReceivedData = "R"
        Try
            SerialPort1.Write(Sendbyte, 0, Sendbyte.Length)
            TextBox1.BackColor = Color.Blue
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try
    End Sub
    Private Sub cRF_On()
        cSendData_set("00140000", 4)
        bReceivedData = "R"
        Try
            SerialPort1.Write(Sendbyte, 0, Sendbyte.Length)
            TextBox1.BackColor = Color.Blue
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try
    End Sub
    Private Sub cAnticollision()
        bReceivedData = "R"
        Try

            SerialPort1.Write(bAnticollision, 0, 21)
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try
    End Sub
    Private Sub cRequest()
        bReceivedData = "R"
        Try
            SerialPort1.Write(bRequest, 0, 13)
            cReceve_kaku()
        Catch ex As Exception
            TextBox1.BackColor = Color.Red
        End Try
    End Sub
    Private Sub cRequest1()
        bReceivedData = "R"
        Try
            SerialPort1.Write(bRequest1, 0, 13)
            cReceve_kaku()
        Catch ex As Exception
            TextBox1.BackColor = Color.Red
        End Try
    End Sub
    ''' <summary>
    ''' cSendData_set_select first writes the card serial from the anticollision reply into bSelect
    ''' itself, so the select names the card just found.
    ''' </summary>
    Private Sub cSelect()
        cSendData_set_select()
        bReceivedData = "R"
        Try
            SerialPort1.Write(bSelect, 0, bSelect.Length)
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try
    End Sub
    Private Sub cCard_Status()
        cSendData_set("00300000", 4)

        bReceivedData = "R"
        Try
            SerialPort1.Write(Sendbyte, 0, Sendbyte.Length)
            TextBox1.BackColor = Color.Blue
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try

    End Sub
    ''' <summary>
    ''' cSendData_set_read puts the two bytes from the select reply into bRead and stores its new
    ''' checksum there before the write.
    ''' </summary>
    Private Sub cRead()
        cSendData_set_read()
        bReceivedData = "R"
        Try
            SerialPort1.Write(bRead, 0, 13)
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try
    End Sub
    Private Sub cHalt()
        ' The header declares 8 data bytes, 12 in all, so RAidsv must be four hex digits; a
        ' shorter or non-hex value makes cSendData_set's CInt throw, outside this Try.
        cSendData_set("00270008" & RAidsv & "000000000000", 12)

        bReceivedData = "R"
        Try
            SerialPort1.Write(Sendbyte, 0, Sendbyte.Length)
            TextBox1.BackColor = Color.Blue
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try


    End Sub
    Private Sub cWrite()
        ' Likewise RAid must be four hex digits to fill the 20 bytes that the header's length 0x10
        ' implies.
        cSendData_set("00250010" & RAid & "0000004C48495051525354550000", 20)

        bReceivedData = "R"
        Try
            SerialPort1.Write(Sendbyte, 0, Sendbyte.Length)
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try


    End Sub
    Private Sub cWrite1()
        cSendData_set("00250010" & RAid & "0000004D56574849505158590000", 20)

        bReceivedData = "R"
        Try
            SerialPort1.Write(Sendbyte, 0, Sendbyte.Length)
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try


    End Sub
    Private Sub cChg_Seting()
        cSendData_set("001100080006010000000000", 12)

        bReceivedData = "R"
        Try
            SerialPort1.Write(Sendbyte, 0, Sendbyte.Length)
            TextBox1.BackColor = Color.Blue
            cReceve_kaku()
        Catch ex As Exception

            TextBox1.BackColor = Color.Red

        End Try


    End Sub
    ''' <summary>
    ''' Loops through request, anticollision, select and read, then appends a record. It returns
    ''' only through Exit While: on any request reply but "1632" with "00" or "12814" (a timeout
    ''' too), a failed select or read, an empty RData, or a file error. It always returns False.
    ''' </summary>
    Public Function ctimer()
        ' Cleared first so Timer1_Tick starts no poll while this one runs.
        timer1sw = 0
        Dim mydelegate As New DataDelegate(AddressOf PrintData)
        ' GoTo L10 jumps to the loop's end and starts another request, as does a recorded card, so
        ' one call keeps reading cards until a request, select, read or write fails.
        While True
            Rjyokyo = 0
            cRequest1()
            If Rjyokyo = 9 Then
                ' Reply bytes 16 and 32 make "1632"; status bytes 0 and 0 make "00", and 128 and
                ' 14 make "12814".
                If RRespons = "1632" Then
                    If RStatus = "00" Then
                        ' new card phase 2
                        GoTo L20
                    ElseIf RStatus = "12814" Then ' new card
                        GoTo L10
                    ElseIf RStatus = "1280" Then ' error
                        Exit While
                    End If
                End If
            End If
            ' Any other request reply, including a timeout, ends this poll; Timer1 starts the next.
            Exit While
' Reached after a "1632"/"00" request reply; an anticollision failure or timeout goes back to
' request instead of ending the poll.
L20:
            TextBox1.BackColor = Color.Yellow
            Rjyokyo = 0
            cAnticollision()
            If Rjyokyo = 9 Then
                If RRespons = "1633" Then
                    If RStatus = "00" Then

                    Else
                        GoTo L10
                    End If
                Else
                    GoTo L10
                End If
            Else
                ' timeout
                GoTo L10
            End If
            ' From select on, any failure ends the whole poll rather than retrying.
            Rjyokyo = 0
            cSelect()
            If Rjyokyo = 9 Then
                If RRespons = "1634" Then
                    If RStatus = "00" Then
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If
            Else
                Exit While
            End If
            Rjyokyo = 0
            cRead()
            If Rjyokyo = 9 Then
                If RRespons = "1652" Then
                    If RStatus = "00" Then
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If
            Else
                Exit While
            End If
            ' cStatus clears RData for a "1652" reply with more than 14 but no more than 22
            ' fields, so such a reply writes nothing.
            If RData = "" Then
                Exit While
            End If
            Try
                Dim sk() As String
                Dim skchr As String
                Using sw As New StreamWriter(fileName, True)
                    ' The subject code is the text before the first "-" in fkamoku, or 0 when none
                    ' is chosen; e.g. "12-Math" gives "12".
                    sk = Split(fkamoku.Text, "-")

                    If fkamoku.Text = "" Then
                        skchr = 0
                    Else
                        skchr = sk(0)
                    End If
                    ' The record holds a yyyyMMddHHmmss timestamp, the subject code, a literal ''
                    ' field and the card's number, characters 3 to 12 of RData. The added vbLf plus
                    ' WriteLine's own line ending end each record with LF then CRLF.
                    sw.WriteLine(Now.ToString("yyyyMMddHHmmss") & "," & skchr & "," & "''" & "," & Mid(RData, 3, 10) & vbLf)
                    sw.Close()
                End Using
            Catch ex As Exception
                Invoke(mydelegate, ("データ書込みエラー"))
                Exit While
            End Try

            Beep()
            Beep()
            Invoke(mydelegate, (Mid(RData, 3, 10)))

L10:

        End While
        timer1sw = 1

        Return False
    End Function


    ''' <summary>
    ''' Builds every fixed command once. Each cSendData_set call ReDims Sendbyte to a new array, so
    ''' the reference stored after it keeps that command through later calls. It then fills the
    ''' subject list from kamoku.txt, one item per line, and the form's 1-based character tables; a
    ''' missing kamoku.txt throws out of Load.
    ''' </summary>
    Private Sub 出席データ読込_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer


        cSendData_set("0021001000000000000000000000000000000000", 20)
        bAnticollision = Sendbyte

        cSendData_set("002000080001000000000000", 12)
        bRequest1 = Sendbyte

        cSendData_set("002000080000000000000000", 12)
        bRequest = Sendbyte

        cSendData_set("002200080000000000000000", 12)
        bSelect = Sendbyte
        '			''////////////////////////////////////////////////////
        '			'// Read Command Message with Block addres =18"
        '			'///////////////////////////////////////////////////
        cSendData_set("003400080000001200020000", 12)
        bRead = Sendbyte
        Using sr As System.IO.StreamReader = New System.IO.StreamReader("My Documents\kamoku.txt", System.Text.Encoding.Default)
            Dim str As String

            While sr.Peek() >= 0
                str = sr.ReadLine()
                fkamoku.Items.Add(str)
            End While
            sr.Close()
        End Using
        Dim ds As String

        ds = "0123456789"

        ' Index i holds digit i - 1, so tbls(1) is "0" and tbls(10) is "9"; tblsk holds the
        ' full-width forms at the same indices, which lets Button1_Click map one onto the other.
        For i = 1 To 10
            tbls(i) = Mid(ds, i, 1)
        Next
        ds = "０１２３４５６７８９"

        For i = 1 To 10
            tblsk(i) = Mid(ds, i, 1)
        Next
        ds = "abcdefghijklmnopqrstuvwxyz"

        ' Lower- and uppercase letters and their full-width forms below share indices, so index 1
        ' is a in all four tables.
        For i = 1 To 26
            tblms(i) = Mid(ds, i, 1)
        Next
        ds = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        For i = 1 To 26
            tblmr(i) = Mid(ds, i, 1)
        Next
        ds = "ａｂｃｄｅｆｇｈｉｊｋｌｍｎｏｐｑｒｓｔｕｖｗｘｙｚ"

        For i = 1 To 26
            tblmks(i) = Mid(ds, i, 1)
        Next
        ds = "ＡＢＣＤＥＦＧＨＩＪＫＬＭＮＯＰＱＲＳＴＵＶＷＸＹＺ"

        For i = 1 To 26
            tblmkr(i) = Mid(ds, i, 1)
        Next

    End Sub

    ''' <summary>
    ''' Parses senddata as hex pairs into sendlen bytes of Sendbyte and appends their XOR as a
    ''' checksum. ReDim Sendbyte(sendlen) gives sendlen + 1 elements, and the loop leaves i at
    ''' sendlen, the last index. E.g. "00140000" with 4 gives 00 14 00 00 14.
    ''' </summary>
    Public Function cSendData_set(ByVal senddata, ByVal sendlen)
        ReDim Sendbyte(sendlen)
        Sendstr = ""
        Dim psum As Integer
        Dim i As Integer
        For i = 0 To sendlen - 1
            Dim tmp As Integer
            tmp = CInt("&h" & Mid(senddata, i * 2 + 1, 2))
            psum = psum Xor tmp
            Sendbyte(i) = tmp

        Next
        Sendbyte(i) = psum
        Return False
    End Function
    Public Function cSendData_set_select()
        ReDim Sendbyte(12)
        Dim psum As Integer
        Dim i As Integer
        ' Sendbyte now refers to bSelect, so the loops below change bSelect itself: bytes 4 to 11
        ' take the 8-byte card serial, and byte 12, where i ends after the second loop, takes the
        ' XOR of bytes 0 to 11.
        Sendbyte = bSelect
        For i = 0 To 7
            Sendbyte(i + 4) = bRCardSno(i)
        Next
        For i = 0 To 11
            psum = psum Xor bSelect(i)
        Next
        Sendbyte(i) = psum
        Return False
    End Function
    Public Function cSendData_set_read()
        Dim psum As Integer
        Dim i As Integer
        ReDim Sendbyte(12)
        ' As for select: bytes 4 and 5 of bRead take bRAid, and bRead(12) takes the fresh
        ' checksum.
        Sendbyte = bRead
        For i = 0 To 1
            Sendbyte(i + 4) = bRAid(i)
        Next
        For i = 0 To 11
            psum = psum Xor bRead(i)
        Next
        bRead(i) = psum
        Return False
    End Function
    ''' <summary>
    ''' Parses bReceivedData, "R" then comma-separated decimal bytes, so buf(1) is reply byte 0.
    ''' RRespons joins bytes 0 and 1 and RStatus bytes 4 and 5; with status "00" the anticollision
    ''' reply fills bRCardSno from bytes 6 to 13, the select reply bRAid from bytes 6 and 7, and the
    ''' read reply RData with 16 characters from bytes 6 to 21. Each field-count test makes sure the
    ''' highest buf index used exists.
    ''' </summary>
    Public Function cStatus()
        Dim buf(50) As String
        Dim colmax As Integer
        Dim i As Integer

        If Mid(bReceivedData, 1, 1) = "R" Then

            buf = Split(bReceivedData, ",")
            colmax = buf.Length
            If colmax > 6 Then

                RRespons = buf(1) & buf(2)
                RStatus = buf(5) & buf(6)

                If RRespons = "1633" Or RRespons = "1634" Or RRespons = "1652" Then
                    If colmax > 8 Then
                        If RRespons = "1634" Then
                            If RStatus = "00" Then
                                For i = 7 To 8
                                    bRAid(i - 7) = CByte(buf(i))
                                Next
                            End If
                        ElseIf colmax > 14 Then
                            If RRespons = "1633" Then
                                If RStatus = "00" Then
                                    For i = 7 To 14
                                        bRCardSno(i - 7) = CByte(buf(i))
                                    Next
                                End If
                            Else
                                RData = ""
                                If colmax > 22 And RRespons = "1652" Then
                                    If RStatus = "00" Then
                                        For i = 7 To 22

                                            RData = RData & Chr(Val(buf(i)))
                                        Next

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return False
    End Function
    ''' <summary>
    ''' Busy-waits on the calling thread until Rjyokyo is 9 or a deadline passes. The deadline is
    ''' the current time cut to the whole second plus 2 s, so the wait lasts 1 to 2 s: at 10:00:05.7
    ''' it ends at 10:00:07.
    ''' </summary>
    Public Function cReceve_kaku()
        Dim gttime As Date = Now
        gttime = gttime.AddTicks(-(gttime.Ticks Mod TimeSpan.TicksPerSecond)).AddSeconds(2)
        Do
        Loop Until Rjyokyo = 9 Or gttime <= Now

        ' Cleared so a timeout leaves both empty; since Rjyokyo is set to 9 below either way,
        ' callers tell a timeout by the empty RRespons, not by Rjyokyo.
        RRespons = ""
        RStatus = ""
        If Rjyokyo = 9 Then
            cStatus()
        End If
        Rjyokyo = 9

        Return False
    End Function


    ''' <summary>
    ''' Records a student number typed into Gno. Each of its exactly 8 characters is normalised:
    ''' ASCII or full-width digits become ASCII digits, and letters in lower, upper, full-width
    ''' lower or full-width upper case become ASCII uppercase, so "ａ１234567" becomes "A1234567". Any
    ''' other character rejects the entry; otherwise the number is appended like a card record and
    ''' shown.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim mydelegate As New DataDelegate(AddressOf PrintData)
        If Gno.Text = "" Then
            Exit Sub
        End If

        If Len(Gno.Text) <> 8 Then
            MsgBox("学籍番号８桁を入力してください")
            Exit Sub
        End If
        Dim lcnt As Integer
        Dim i As Integer
        Dim tbls1(8) As String, chk(8) As Integer
        Dim chkcnt As Integer
        For lcnt = 1 To 8
            tbls1(lcnt) = ""
            chk(lcnt) = 0
        Next
        Dim NOO As String
        NOO = ""
        ' Each table is tried only while chk is still 0, so the first match decides the character.
        For lcnt = 1 To 8
            If chk(lcnt) = 0 Then
                For i = 1 To 10
                    If Mid(Gno.Text, lcnt, 1) = tbls(i) Then
                        tbls1(lcnt) = tbls(i)
                        chk(lcnt) = 1
                        Exit For
                    End If
                Next
            End If

            If chk(lcnt) = 0 Then
                For i = 1 To 10
                    If Mid(Gno.Text, lcnt, 1) = tblsk(i) Then
                        tbls1(lcnt) = tbls(i)
                        chk(lcnt) = 1
                        Exit For
                    End If
                Next
            End If
            If chk(lcnt) = 0 Then
                For i = 1 To 26
                    If Mid(Gno.Text, lcnt, 1) = tblmr(i) Then
                        tbls1(lcnt) = tblmr(i)
                        chk(lcnt) = 1
                        Exit For
                    End If
                Next
            End If
            If chk(lcnt) = 0 Then
                For i = 1 To 26
                    If Mid(Gno.Text, lcnt, 1) = tblms(i) Then
                        tbls1(lcnt) = tblmr(i)
                        chk(lcnt) = 1
                        Exit For
                    End If
                Next
            End If
            If chk(lcnt) = 0 Then
                For i = 1 To 26
                    If Mid(Gno.Text, lcnt, 1) = tblmks(i) Then
                        tbls1(lcnt) = tblmr(i)
                        chk(lcnt) = 1
                        Exit For
                    End If
                Next
            End If
            If chk(lcnt) = 0 Then
                For i = 1 To 26
                    If Mid(Gno.Text, lcnt, 1) = tblmkr(i) Then
                        tbls1(lcnt) = tblmr(i)
                        chk(lcnt) = 1
                        Exit For
                    End If
                Next
            End If
        Next
        chkcnt = 0
        For lcnt = 1 To 8
            NOO = NOO & tbls1(lcnt)
            If chk(lcnt) = 1 Then
                chkcnt = chkcnt + 1
            End If
        Next
        If chkcnt <> 8 Then
            MsgBox("もう一度入力してください")
            Exit Sub
        End If
        Gno.Text = NOO
        Dim sk() As String
        Dim skchr As String

        sk = Split(fkamoku.Text, "-")

        If fkamoku.Text = "" Then
            skchr = 0
        Else
            skchr = sk(0)
        End If
        Try
            Using sw As New StreamWriter(fileName, True)
                ' Same record layout as ctimer's, with the normalised student number in the
                ' card-number field.
                sw.WriteLine(Now.ToString("yyyyMMddHHmmss") & "," & skchr & "," & "''" & "," & Gno.Text & vbLf)
                sw.Close()
            End Using
        Catch ex As Exception
            Invoke(mydelegate, ("データ書込みエラー"))

        End Try
        Beep()
        Beep()
        Invoke(mydelegate, (Gno.Text))
        Gno.Text = ""

    End Sub


End Class
