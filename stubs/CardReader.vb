' Stand-in for the RFID card reader on COM1, a device that can't be had here. It answers the
' frames the form sends, computing every reply: 0, command, two length bytes, data, XOR in; 0x10,
' command, two length bytes, two status bytes, payload, XOR out; either length counts the bytes
' between it and the XOR. Each line typed on the program's standard input is one card held to it; a
' test calls Hold.
Public Class CardReader

    ''' <summary>
    ''' The one reader of the program; its state outlasts a Close and a new Open of the port.
    ''' </summary>
    Public Shared Reader As New CardReader()

    ''' <summary>
    ''' 9600 until the reader takes the settings command, then 38400.
    ''' </summary>
    Private BaudRate As Integer = 9600
    Private rfOn As Boolean
    Private issued As Integer
    Private ReadOnly field As New Collections.Generic.Queue(Of Card)

    Private Class Card
        Public Block As Byte()
        Public Serial As Byte()
        Public Id As Byte()
    End Class

    Shared Sub New()
        Dim stdin As New Threading.Thread(AddressOf ReadCards)
        stdin.IsBackground = True
        stdin.Start()
    End Sub

    Private Shared Sub ReadCards()
        Dim line As String = Console.ReadLine()
        While line IsNot Nothing
            Reader.Hold(line)
            line = Console.ReadLine()
        End While
    End Sub

    ''' <summary>
    ''' Holds a card whose block is these 16 characters (padded with spaces or cut) to the reader;
    ''' it stays in the field until it has been read. Each card gets a serial and an id of its own.
    ''' </summary>
    Public Sub Hold(ByVal block As String)
        SyncLock field
            issued += 1
            field.Enqueue(New Card With {
                .Block = Text.Encoding.ASCII.GetBytes(Left(block & Space(16), 16)),
                .Serial = BitConverter.GetBytes(CLng(issued)),
                .Id = BitConverter.GetBytes(CShort(issued))})
        End SyncLock
    End Sub

    ''' <summary>
    ''' The reply to a frame sent at baud, or Nothing when the frame's last byte is not the XOR of
    ''' the others or the rate is not the reader's.
    ''' </summary>
    Public Function Answer(ByVal frame As Byte(), ByVal baud As Integer) As Byte()
        Dim last As Integer = frame.Length - 1
        If baud <> BaudRate OrElse Checksum(frame, last) <> frame(last) Then Return Nothing
        Dim command As Byte = frame(1)
        SyncLock field
            Dim card As Card = If(rfOn AndAlso field.Count > 0, field.Peek(), Nothing)
            Select Case command
                Case &H10
                    Return Reply(command, 0, If(rfOn, 48, 32))
                Case &H14
                    rfOn = True
                    Return Reply(command, 0, 0)
                Case &H11
                    BaudRate = 38400
                    Return Reply(command, 0, 0)
                Case &H20
                    If card IsNot Nothing Then Return Reply(command, 0, 0)
                Case &H21
                    If card IsNot Nothing Then Return Reply(command, 0, 0, card.Serial)
                Case &H22
                    If card IsNot Nothing AndAlso Carries(frame, card.Serial) Then Return Reply(command, 0, 0, card.Id)
                Case &H34
                    If card IsNot Nothing AndAlso Carries(frame, card.Id) Then
                        field.Dequeue()
                        Return Reply(command, 0, 0, card.Block)
                    End If
            End Select
        End SyncLock
        Return Reply(command, 128, 0)
    End Function

    ''' <summary>
    ''' Whether the frame's data, from byte 4 on, starts with these bytes.
    ''' </summary>
    Private Shared Function Carries(ByVal frame As Byte(), ByVal bytes As Byte()) As Boolean
        For i As Integer = 0 To bytes.Length - 1
            If frame(i + 4) <> bytes(i) Then Return False
        Next
        Return True
    End Function

    Private Shared Function Reply(ByVal command As Byte, ByVal status1 As Byte, ByVal status2 As Byte, ByVal ParamArray payload As Byte()) As Byte()
        Dim bytes As New Collections.Generic.List(Of Byte) From {&H10, command, CByte((payload.Length + 2) \ 256), CByte((payload.Length + 2) Mod 256), status1, status2}
        bytes.AddRange(payload)
        bytes.Add(Checksum(bytes.ToArray(), bytes.Count))
        Return bytes.ToArray()
    End Function

    Private Shared Function Checksum(ByVal bytes As Byte(), ByVal count As Integer) As Byte
        Dim sum As Byte = 0
        For i As Integer = 0 To count - 1
            sum = sum Xor bytes(i)
        Next
        Return sum
    End Function

End Class
