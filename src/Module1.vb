' Holds the state shared by the attendance form: the path of the record log, the command byte
' arrays sent to the card reader, the raw reply string and the fields parsed from it, and the
' flags that pace polling. The form's serial receive handler and its command senders communicate
' only through these fields, chiefly bReceivedData and Rjyokyo. The form declares its own
' character tables under the same names as the six at the end, and inside the form those shadow
' these.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Partial Module Module1

    ' Variables for specifying the file pathe to be operated.
    Public fileName As String = "My Documents\BS2260.txt"

    ''' <summary>
    ''' The last text PrintData showed; an identical next entry is not shown again.
    ''' </summary>
    Public rfiddatasv As String

    Public lkun_soushin As Long '      ' 送信Byte 数
    Public grcnt As Long '             ' 受信Byte 数    
    Dim sq2 As Long
    Public rkun_soushin(40) As Byte '          ' 送信buffer
    Public grs_seq_i(40) As String '           ' 送信 bit 数
    Public rs_seq_o(40) As String '            ' 送信 Data
    Public grr_data(4100) As Byte '            ' 受信 Data
    Public PortBit(39) As String '             ' Bit number バイナリ
    Public rfidcnt As Long
    Public grr_io_flg As Long '        ' 送受信中フラグ(1受信中)

    Public iRioData As String
    Public tShortio(72) As String

    Public gsio_bufI(1050) As String
    Public gsio_bufO(1050) As String
    Public lio_Obuf(2050) As String
    Public jio_Ibuf_cnt As Integer
    Public jio_Obuf_cnt As Integer
    Public loop_Syoriset_cnt As Long
    Public loop_syori_cnt As Long

    Public loop_W1ms_cnt As Long

    Public rtimcnt As Integer

    Public loop_r_syori_cnt As Long

    Public loop_r_end_sw As Long
    Public loop_end_sw As Long

    Public gcharbufw(1000) As Byte
    Public gcharbufr(1000) As Byte


    Public sspacket(100) As Byte

    Public gl_charstart(40) As UInt16
    Public gl_charpng(40) As Long

    Public gCharset(20) As String
    ''' <summary>
    ''' cSendData_set ReDims this to a new array on each call, with the XOR checksum in its last
    ''' element.
    ''' </summary>
    Public Sendbyte() As Byte

    Public bReceivedData As String
    Public bAnticollision() As Byte
    Public bRequest() As Byte
    Public bRequest1() As Byte
    Public bSelect() As Byte
    Public bRead() As Byte
    Public bRAid(1) As Byte
    Public bRCardSno(7) As Byte
    Public RData As String

    Public RAid As String
    Public RAidsv As String

    Public Sendstr As String
    Public Rjyokyo As Integer
    Public RRespons As String
    Public RStatus As String

    Public timer1sw As Long

    Public tbls(10) As String
    Public tblsk(10) As String
    Public tblms(26) As String
    Public tblmr(26) As String
    Public tblmks(26) As String
    Public tblmkr(26) As String

End Module
