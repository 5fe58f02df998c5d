' Stand-in for System.IO.Ports.SerialPort, compiled in when the program is not built on Windows.
' Mono's SerialPort never raises DataReceived and its Open fails on a pseudo-terminal, so no reader
' can be put behind it. This one has only what the form calls: Open joins it to the card reader
' stand-in (CardReader.vb), Write hands each frame to the reader, and the reply comes back byte by
' byte through DataReceived on another thread.
Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits ComponentModel.Component

        Public Event DataReceived As SerialDataReceivedEventHandler
        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600
        Public Property Parity As Parity = Parity.None
        Public Property RtsEnable As Boolean
        Private reader As hf60test.CardReader
        Private ReadOnly received As New Collections.Generic.Queue(Of Byte)
        Private ReadOnly line As New Object

        Public Sub New(ByVal container As ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return reader IsNot Nothing
            End Get
        End Property

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            reader = hf60test.CardReader.Reader
        End Sub

        Public Sub Close()
            reader = Nothing
        End Sub

        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock received
                    Return received.Count
                End SyncLock
            End Get
        End Property

        Public Function ReadByte() As Integer
            SyncLock received
                Return received.Dequeue()
            End SyncLock
        End Function

        Public Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
            Dim frame(count - 1) As Byte
            Array.Copy(buffer, offset, frame, 0, count)
            Dim reply As Byte() = reader.Answer(frame, BaudRate)
            If reply Is Nothing Then Return
            Threading.ThreadPool.QueueUserWorkItem(Sub(state) Deliver(reply))
        End Sub

        ''' <summary>
        ''' The reply comes in a byte at a time, as over the line, each byte with its own
        ''' DataReceived; one reply's events follow another's, never mixing with them.
        ''' </summary>
        Private Sub Deliver(ByVal reply As Byte())
            SyncLock line
                For Each b As Byte In reply
                    SyncLock received
                        received.Enqueue(b)
                    End SyncLock
                    RaiseEvent DataReceived(Me, Nothing)
                    Threading.Thread.Sleep(1)
                Next
            End SyncLock
        End Sub

    End Class

End Namespace
