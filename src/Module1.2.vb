Module Module1
    Public bReceivedData As String
    Public Flag As Boolean

    Public Rjyokyo As Integer
    ' Description Of Variable
    ' Respons 2byte status
    Public RRespons As String
    Public Rlen As String
    Public RStatus As String
    Public RCardSno As String

    ''' <summary>
    ''' The bound is inclusive, so this holds 8 bytes, indexes 0 to 7.
    ''' </summary>
    Public bRCardSno(7) As Byte  'rCode
    Public RCardSnosv As String
    Public RCardSnonama As String
    ''' <summary>
    ''' Two bytes, indexes 0 and 1.
    ''' </summary>
    Public bRAid(1) As Byte  'rID
    Public bRAidsv(1) As Byte  'rID  
    Public RAid As String
    Public RAidsv As String
    Public RData As String
    
    Public sendlen As Integer
    ' Send Buffer
    Public Sendstr As String
    Public Sendbyte As Byte()
    Public rfiddata As String = ""
    ''' <summary>
    ''' Relative path, resolved against the process's current directory when the file is opened.
    ''' </summary>
    Public fileName As String = "My Documents\出席データ.txt"
    Public rfidcnt As Long = 0
    Public timer1sw As Long = 0

    ''' <summary>
    ''' 21 bytes; the frames below hold 13 each.
    ''' </summary>
    Public bAnticollision(20) As Byte    '2009.12.02
    Public bRequest(12) As Byte    '2009.12.02
    Public bRequest1(12) As Byte    '2009.12.02
    Public bSelect(12) As Byte    '2009.12.02
    Public bRead(12) As Byte    '2009.12.02
    Public bHolt(12) As Byte    '2009.12.02
    Public wsw As Integer = 0
    Public rfiddatasv As String = ""
    Public sw As Integer = 0
End Module
